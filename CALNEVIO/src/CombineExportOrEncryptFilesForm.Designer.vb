Namespace CALNEVIO
Partial Class CombineExportOrEncryptFilesForm
    Inherits TorroTec.FormTemplate

    Public WithEvents BrowseFilesButton As System.Windows.Forms.Button
    Public WithEvents OutputFile1TextBox As System.Windows.Forms.TextBox
    Public WithEvents EARSNetDataSourceLabel As System.Windows.Forms.Label
    Public WithEvents SaveAsTypeLabel As System.Windows.Forms.Label
    Public WithEvents NewDataFileLabel As System.Windows.Forms.Label
    Public WithEvents MainOpitonsGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents lstInputFiles As System.Windows.Forms.ListBox
    Public WithEvents SelectFilesButton As System.Windows.Forms.Button
    Public WithEvents DataFilesGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents MergeDataFilesButton As System.Windows.Forms.Button
    Public WithEvents IndicateFormatLabel As System.Windows.Forms.Label
    Public WithEvents SelectDataFileLabel As System.Windows.Forms.Label
    Public WithEvents SummaryProgressMessageLabel As System.Windows.Forms.Label
    Public WithEvents NumberOfRecordsLabel As System.Windows.Forms.Label
    Public WithEvents HashDalmeRixPatientID As System.Windows.Forms.CheckBox
    Public WithEvents BrowseRISFile As System.Windows.Forms.Button
    Friend WithEvents RISFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GlassOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SampleUrogenital As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Blood As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Urogenital As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Stool As System.Windows.Forms.CheckBox
    Friend WithEvents RIS_Urine As System.Windows.Forms.CheckBox
    Friend WithEvents SampleUrine As System.Windows.Forms.CheckBox
    Friend WithEvents SampleBlood As System.Windows.Forms.CheckBox
    Friend WithEvents SampleStool As System.Windows.Forms.CheckBox
    Friend WithEvents GLASS_DataYearLabel As System.Windows.Forms.Label
    Friend WithEvents DataYear As System.Windows.Forms.ComboBox
    Friend WithEvents DalmeRix_Panel As System.Windows.Forms.Panel
    Friend WithEvents DalmeRix_Year As System.Windows.Forms.ComboBox
    Friend WithEvents DalmeRix_MonthLabel As System.Windows.Forms.Label
    Friend WithEvents DalmeRix_Month As System.Windows.Forms.ComboBox
    Friend WithEvents DalmeRix_YearLabel As System.Windows.Forms.Label
    Friend WithEvents EnableRISCheckbox As System.Windows.Forms.CheckBox
    Public WithEvents BrowseSamplesFile As System.Windows.Forms.Button
    Friend WithEvents SamplesFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EnableSampleStatisticsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents SamplesPanel As System.Windows.Forms.Panel
    Friend WithEvents RISPanel As System.Windows.Forms.Panel
    Friend WithEvents GLASS_DataSetLabel As System.Windows.Forms.Label
    Friend WithEvents GLASSDataSet As System.Windows.Forms.ComboBox

End Class
End Namespace
