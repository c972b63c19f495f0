Macro name = Country by specimen month
Study = Isolate listing summary (Rows = COUNTRY_A, Columns = SPEC_DATE by MONTH)
Organisms = ALL
Graph: Row = LABORATORY.COUNTRYCODE ({SessionKey}_Isolate listing summary - Country by specimen month.png|Isolates by month)
Output = Text File ({SessionKey}_Isolate listing summary - Country by specimen month.txt)
