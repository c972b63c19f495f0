Macro name = Gram negative by sex
Study = Susceptibility summary (Rows = SEX, Columns = {StatisticsVariables})
Organisms = GM-
Study antibiotics = ALL
One per patient, unit = By patient, First isolate
Output = Text File ({SessionKey}_%Susceptible - Gram negative by sex.txt)
