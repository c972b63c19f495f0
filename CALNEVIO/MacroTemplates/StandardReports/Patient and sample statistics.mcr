Macro name = Patient and sample statistics
Study = Isolate listing summary (Rows = SPEC_TYPE, Columns = SPEC_DATE by Month)
Organisms = ALL
One per patient, unit = By patient, First isolate
