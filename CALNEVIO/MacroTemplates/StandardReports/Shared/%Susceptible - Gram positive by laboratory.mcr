Macro name = Gram positive by laboratory
Study = Susceptibility summary (Rows = LABORATORY, Columns = {StatisticsVariables})
Organisms = GM+
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram positive by laboratory.txt)
