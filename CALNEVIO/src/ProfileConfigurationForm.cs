using TorroTec;

namespace CALNEVIO
{
  partial class ProfileConfigurationForm
  {
    /// <summary>
    /// Constructors the specified form mode.
    /// </summary>
    /// <param name="formMode_">The form mode.</param>
    /// <param name="automaticallyRunAndSaveProfiles_">if set to <c>true</c> [automatically run and save profiles_].</param>
    public ProfileConfigurationForm(Mode formMode_, FileNameInfo[] dataFiles_ = null, bool automaticallyRunAndSaveProfiles_ = false)
    {
      //initialize the form
      InitializeComponent();

      // Null dataFiles_ keeps the empty-array default, so BeginAnalysisButton_Click can call
      // DataFiles.Count() safely and asks for files instead of failing.
      FormMode = formMode_;
      AutomaticallyRunAndSaveProfiles = automaticallyRunAndSaveProfiles_;
      if(dataFiles_ != null)
      {
        DataFiles = dataFiles_;
      }
    }
  }
}
