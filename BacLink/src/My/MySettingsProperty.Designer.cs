namespace BacLink.My
{
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal static class MySettingsProperty
    {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::BacLink.Settings Settings
        {
            get
            {
                return global::BacLink.Settings.Default;
            }
        }
    }
}
