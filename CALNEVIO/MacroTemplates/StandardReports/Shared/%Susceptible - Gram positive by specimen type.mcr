Macro name = Gram positive by specimen type
Study = Susceptibility summary (Rows = SPEC_TYPE, Columns = {StatisticsVariables})
Organisms = GM+
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram positive by specimen type.txt)
