using Microsoft.VisualBasic;
using Microsoft.VisualBasic.ApplicationServices;
using System;
using System.Collections;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;
using System.Data.SqlClient;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace CALNEVIO.My
{
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    [HideModuleName()]
    internal static class MyProject
    {

        private readonly static ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new ThreadSafeObjectProvider<MyComputer>();
        [HelpKeyword("My.Computer")]
        internal static MyComputer Computer
        {
            [DebuggerHidden()]
            get
            {
                return m_ComputerObjectProvider.GetInstance;
            }
        }

        private readonly static ThreadSafeObjectProvider<MyApplication> m_AppObjectProvider = new ThreadSafeObjectProvider<MyApplication>();
        [HelpKeyword("My.Application")]
        internal static MyApplication Application
        {
            [DebuggerHidden()]
            get
            {
                return m_AppObjectProvider.GetInstance;
            }
        }

        private readonly static ThreadSafeObjectProvider<User> m_UserObjectProvider = new ThreadSafeObjectProvider<User>();
        [HelpKeyword("My.User")]
        internal static User User
        {
            [DebuggerHidden()]
            get
            {
                return m_UserObjectProvider.GetInstance;
            }
        }

        private static ThreadSafeObjectProvider<MyForms> m_MyFormsObjectProvider = new ThreadSafeObjectProvider<MyForms>();
        [HelpKeyword("My.Forms")]
        internal static MyForms Forms
        {
            [DebuggerHidden()]
            get
            {
                return m_MyFormsObjectProvider.GetInstance;
            }
        }

        private readonly static ThreadSafeObjectProvider<MyWebServices> m_MyWebServicesObjectProvider = new ThreadSafeObjectProvider<MyWebServices>();
        [HelpKeyword("My.WebServices")]
        internal static MyWebServices WebServices
        {
            [DebuggerHidden()]
            get
            {
                return m_MyWebServicesObjectProvider.GetInstance;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        [MyGroupCollection("System.Windows.Forms.Form", "Create__Instance__", "Dispose__Instance__", "My.MyProject.Forms")]
        internal sealed class MyForms
        {
            [EditorBrowsable(EditorBrowsableState.Never)]
            public AlertConfigurationForm m_AlertConfigurationForm;

            public AlertConfigurationForm AlertConfigurationForm
            {
                [DebuggerHidden()]
                get
                {
                    m_AlertConfigurationForm = Create__Instance__(m_AlertConfigurationForm);
                    return m_AlertConfigurationForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AlertConfigurationForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AlertConfigurationForm);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AlertEditor m_AlertEditor;

            public AlertEditor AlertEditor
            {
                [DebuggerHidden()]
                get
                {
                    m_AlertEditor = Create__Instance__(m_AlertEditor);
                    return m_AlertEditor;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AlertEditor))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AlertEditor);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AMASS_AboutForm m_AMASS_AboutForm;

            public AMASS_AboutForm AMASS_AboutForm
            {
                [DebuggerHidden()]
                get
                {
                    m_AMASS_AboutForm = Create__Instance__(m_AMASS_AboutForm);
                    return m_AMASS_AboutForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AMASS_AboutForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AMASS_AboutForm);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AnalysisConfigurationMainForm m_AnalysisConfigurationMainForm;

            public AnalysisConfigurationMainForm AnalysisConfigurationMainForm
            {
                [DebuggerHidden()]
                get
                {
                    m_AnalysisConfigurationMainForm = Create__Instance__(m_AnalysisConfigurationMainForm);
                    return m_AnalysisConfigurationMainForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AnalysisConfigurationMainForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AnalysisConfigurationMainForm);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AnalysisOutput m_AnalysisOutput;

            public AnalysisOutput AnalysisOutput
            {
                [DebuggerHidden()]
                get
                {
                    m_AnalysisOutput = Create__Instance__(m_AnalysisOutput);
                    return m_AnalysisOutput;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AnalysisOutput))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AnalysisOutput);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AnalysisSelection m_AnalysisSelection;

            public AnalysisSelection AnalysisSelection
            {
                [DebuggerHidden()]
                get
                {
                    m_AnalysisSelection = Create__Instance__(m_AnalysisSelection);
                    return m_AnalysisSelection;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AnalysisSelection))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AnalysisSelection);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AnalysisSubOptions m_AnalysisSubOptions;

            public AnalysisSubOptions AnalysisSubOptions
            {
                [DebuggerHidden()]
                get
                {
                    m_AnalysisSubOptions = Create__Instance__(m_AnalysisSubOptions);
                    return m_AnalysisSubOptions;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_AnalysisSubOptions))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_AnalysisSubOptions);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public BacTrackSummary m_BacTrackSummary;

            public BacTrackSummary BacTrackSummary
            {
                [DebuggerHidden()]
                get
                {
                    m_BacTrackSummary = Create__Instance__(m_BacTrackSummary);
                    return m_BacTrackSummary;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_BacTrackSummary))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_BacTrackSummary);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public CreateOrCopyExistingLaboratory m_CreateOrCopyExistingLaboratory;

            public CreateOrCopyExistingLaboratory CreateOrCopyExistingLaboratory
            {
                [DebuggerHidden()]
                get
                {
                    m_CreateOrCopyExistingLaboratory = Create__Instance__(m_CreateOrCopyExistingLaboratory);
                    return m_CreateOrCopyExistingLaboratory;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_CreateOrCopyExistingLaboratory))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_CreateOrCopyExistingLaboratory);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public CreateReport m_CreateReport;

            public CreateReport CreateReport
            {
                [DebuggerHidden()]
                get
                {
                    m_CreateReport = Create__Instance__(m_CreateReport);
                    return m_CreateReport;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_CreateReport))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_CreateReport);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public DataFieldConfiguration m_DataFieldConfiguration;

            public DataFieldConfiguration DataFieldConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_DataFieldConfiguration = Create__Instance__(m_DataFieldConfiguration);
                    return m_DataFieldConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_DataFieldConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_DataFieldConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public DefineExpertRule m_DefineExpertRule;

            public DefineExpertRule DefineExpertRule
            {
                [DebuggerHidden()]
                get
                {
                    m_DefineExpertRule = Create__Instance__(m_DefineExpertRule);
                    return m_DefineExpertRule;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_DefineExpertRule))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_DefineExpertRule);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EditAntibioticProfile m_EditAntibioticProfile;

            public EditAntibioticProfile EditAntibioticProfile
            {
                [DebuggerHidden()]
                get
                {
                    m_EditAntibioticProfile = Create__Instance__(m_EditAntibioticProfile);
                    return m_EditAntibioticProfile;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_EditAntibioticProfile))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_EditAntibioticProfile);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ExpertRuleSetSelectionForm m_ExpertRuleSetSelectionForm;

            public ExpertRuleSetSelectionForm ExpertRuleSetSelectionForm
            {
                [DebuggerHidden()]
                get
                {
                    m_ExpertRuleSetSelectionForm = Create__Instance__(m_ExpertRuleSetSelectionForm);
                    return m_ExpertRuleSetSelectionForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ExpertRuleSetSelectionForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ExpertRuleSetSelectionForm);
                }
            }




            [EditorBrowsable(EditorBrowsableState.Never)]
            public ExportCALNEVIO_Data m_ExportCALNEVIO_Data;

            public ExportCALNEVIO_Data ExportCALNEVIO_Data
            {
                [DebuggerHidden()]
                get
                {
                    m_ExportCALNEVIO_Data = Create__Instance__(m_ExportCALNEVIO_Data);
                    return m_ExportCALNEVIO_Data;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ExportCALNEVIO_Data))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ExportCALNEVIO_Data);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public QUARIVAN_DatafieldSelection m_QUARIVAN_DatafieldSelection;

            public QUARIVAN_DatafieldSelection QUARIVAN_DatafieldSelection
            {
                [DebuggerHidden()]
                get
                {
                    m_QUARIVAN_DatafieldSelection = Create__Instance__(m_QUARIVAN_DatafieldSelection);
                    return m_QUARIVAN_DatafieldSelection;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_QUARIVAN_DatafieldSelection))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_QUARIVAN_DatafieldSelection);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public QUARIVAN_ShortOrLongList m_QUARIVAN_ShortOrLongList;

            public QUARIVAN_ShortOrLongList QUARIVAN_ShortOrLongList
            {
                [DebuggerHidden()]
                get
                {
                    m_QUARIVAN_ShortOrLongList = Create__Instance__(m_QUARIVAN_ShortOrLongList);
                    return m_QUARIVAN_ShortOrLongList;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_QUARIVAN_ShortOrLongList))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_QUARIVAN_ShortOrLongList);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public FileStructureDifferenceNotificationForm m_FileStructureDifferenceNotificationForm;

            public FileStructureDifferenceNotificationForm FileStructureDifferenceNotificationForm
            {
                [DebuggerHidden()]
                get
                {
                    m_FileStructureDifferenceNotificationForm = Create__Instance__(m_FileStructureDifferenceNotificationForm);
                    return m_FileStructureDifferenceNotificationForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_FileStructureDifferenceNotificationForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_FileStructureDifferenceNotificationForm);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmAbxBreakpointsSpeciesAdd m_frmAbxBreakpointsSpeciesAdd;

            public frmAbxBreakpointsSpeciesAdd frmAbxBreakpointsSpeciesAdd
            {
                [DebuggerHidden()]
                get
                {
                    m_frmAbxBreakpointsSpeciesAdd = Create__Instance__(m_frmAbxBreakpointsSpeciesAdd);
                    return m_frmAbxBreakpointsSpeciesAdd;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmAbxBreakpointsSpeciesAdd))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmAbxBreakpointsSpeciesAdd);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AntibioticConfigurationForm m_frmAbxList;

            public AntibioticConfigurationForm frmAbxList
            {
                [DebuggerHidden()]
                get
                {
                    m_frmAbxList = Create__Instance__(m_frmAbxList);
                    return m_frmAbxList;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmAbxList))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmAbxList);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmAbxPanelSequence m_frmAbxPanelSequence;

            public frmAbxPanelSequence frmAbxPanelSequence
            {
                [DebuggerHidden()]
                get
                {
                    m_frmAbxPanelSequence = Create__Instance__(m_frmAbxPanelSequence);
                    return m_frmAbxPanelSequence;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmAbxPanelSequence))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmAbxPanelSequence);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmAbxSelectiveRuleDefine m_frmAbxSelectiveRuleDefine;

            public frmAbxSelectiveRuleDefine frmAbxSelectiveRuleDefine
            {
                [DebuggerHidden()]
                get
                {
                    m_frmAbxSelectiveRuleDefine = Create__Instance__(m_frmAbxSelectiveRuleDefine);
                    return m_frmAbxSelectiveRuleDefine;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmAbxSelectiveRuleDefine))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmAbxSelectiveRuleDefine);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmAlertMessages m_frmAlertMessages;

            public frmAlertMessages frmAlertMessages
            {
                [DebuggerHidden()]
                get
                {
                    m_frmAlertMessages = Create__Instance__(m_frmAlertMessages);
                    return m_frmAlertMessages;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmAlertMessages))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmAlertMessages);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmBrowseAntibiotics m_frmBrowseAntibiotics;

            public frmBrowseAntibiotics frmBrowseAntibiotics
            {
                [DebuggerHidden()]
                get
                {
                    m_frmBrowseAntibiotics = Create__Instance__(m_frmBrowseAntibiotics);
                    return m_frmBrowseAntibiotics;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmBrowseAntibiotics))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmBrowseAntibiotics);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmConfigFieldsAdd m_frmConfigFieldsAdd;

            public frmConfigFieldsAdd frmConfigFieldsAdd
            {
                [DebuggerHidden()]
                get
                {
                    m_frmConfigFieldsAdd = Create__Instance__(m_frmConfigFieldsAdd);
                    return m_frmConfigFieldsAdd;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmConfigFieldsAdd))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmConfigFieldsAdd);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmConfigFieldsCodes m_frmConfigFieldsCodes;

            public frmConfigFieldsCodes frmConfigFieldsCodes
            {
                [DebuggerHidden()]
                get
                {
                    m_frmConfigFieldsCodes = Create__Instance__(m_frmConfigFieldsCodes);
                    return m_frmConfigFieldsCodes;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmConfigFieldsCodes))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmConfigFieldsCodes);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmExpertRuleAlerts m_frmExpertRuleAlerts;

            public frmExpertRuleAlerts frmExpertRuleAlerts
            {
                [DebuggerHidden()]
                get
                {
                    m_frmExpertRuleAlerts = Create__Instance__(m_frmExpertRuleAlerts);
                    return m_frmExpertRuleAlerts;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmExpertRuleAlerts))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmExpertRuleAlerts);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public MacroSelectionForm m_frmMacroMain;

            public MacroSelectionForm frmMacroMain
            {
                [DebuggerHidden()]
                get
                {
                    m_frmMacroMain = Create__Instance__(m_frmMacroMain);
                    return m_frmMacroMain;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmMacroMain))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmMacroMain);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmSearchRecordset m_frmSearchRecordset;

            public frmSearchRecordset frmSearchRecordset
            {
                [DebuggerHidden()]
                get
                {
                    m_frmSearchRecordset = Create__Instance__(m_frmSearchRecordset);
                    return m_frmSearchRecordset;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmSearchRecordset))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmSearchRecordset);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmUserDefinedAntibiotic m_frmUserDefinedAntibiotic;

            public frmUserDefinedAntibiotic frmUserDefinedAntibiotic
            {
                [DebuggerHidden()]
                get
                {
                    m_frmUserDefinedAntibiotic = Create__Instance__(m_frmUserDefinedAntibiotic);
                    return m_frmUserDefinedAntibiotic;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmUserDefinedAntibiotic))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmUserDefinedAntibiotic);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public frmUserDefinedField m_frmUserDefinedField;

            public frmUserDefinedField frmUserDefinedField
            {
                [DebuggerHidden()]
                get
                {
                    m_frmUserDefinedField = Create__Instance__(m_frmUserDefinedField);
                    return m_frmUserDefinedField;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmUserDefinedField))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmUserDefinedField);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public TextFileDisplay m_frmViewTextFile;

            public TextFileDisplay frmViewTextFile
            {
                [DebuggerHidden()]
                get
                {
                    m_frmViewTextFile = Create__Instance__(m_frmViewTextFile);
                    return m_frmViewTextFile;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_frmViewTextFile))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_frmViewTextFile);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public GuidelineSelection m_GuidelineSelection;

            public GuidelineSelection GuidelineSelection
            {
                [DebuggerHidden()]
                get
                {
                    m_GuidelineSelection = Create__Instance__(m_GuidelineSelection);
                    return m_GuidelineSelection;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_GuidelineSelection))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_GuidelineSelection);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public InstallAMASSType m_InstallAMASSType;

            public InstallAMASSType InstallAMASSType
            {
                [DebuggerHidden()]
                get
                {
                    m_InstallAMASSType = Create__Instance__(m_InstallAMASSType);
                    return m_InstallAMASSType;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_InstallAMASSType))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_InstallAMASSType);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public IsolateCriteriaEditor m_IsolateCriteriaEditor;

            public IsolateCriteriaEditor IsolateCriteriaEditor
            {
                [DebuggerHidden()]
                get
                {
                    m_IsolateCriteriaEditor = Create__Instance__(m_IsolateCriteriaEditor);
                    return m_IsolateCriteriaEditor;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_IsolateCriteriaEditor))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_IsolateCriteriaEditor);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public IsolateCriteriaList m_IsolateCriteriaList;

            public IsolateCriteriaList IsolateCriteriaList
            {
                [DebuggerHidden()]
                get
                {
                    m_IsolateCriteriaList = Create__Instance__(m_IsolateCriteriaList);
                    return m_IsolateCriteriaList;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_IsolateCriteriaList))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_IsolateCriteriaList);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public LaboratoryBreakpointConfiguration m_LaboratoryBreakpointConfiguration;

            public LaboratoryBreakpointConfiguration LaboratoryBreakpointConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_LaboratoryBreakpointConfiguration = Create__Instance__(m_LaboratoryBreakpointConfiguration);
                    return m_LaboratoryBreakpointConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_LaboratoryBreakpointConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_LaboratoryBreakpointConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public LanguageAndDates m_LanguageAndDates;

            public LanguageAndDates LanguageAndDates
            {
                [DebuggerHidden()]
                get
                {
                    m_LanguageAndDates = Create__Instance__(m_LanguageAndDates);
                    return m_LanguageAndDates;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_LanguageAndDates))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_LanguageAndDates);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public LocationEditor m_LocationEditor;

            public LocationEditor LocationEditor
            {
                [DebuggerHidden()]
                get
                {
                    m_LocationEditor = Create__Instance__(m_LocationEditor);
                    return m_LocationEditor;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_LocationEditor))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_LocationEditor);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ModifyClinicalReport m_ModifyClinicalReport;

            public ModifyClinicalReport ModifyClinicalReport
            {
                [DebuggerHidden()]
                get
                {
                    m_ModifyClinicalReport = Create__Instance__(m_ModifyClinicalReport);
                    return m_ModifyClinicalReport;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ModifyClinicalReport))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ModifyClinicalReport);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ModifyLaboratory m_ModifyLaboratory;

            public ModifyLaboratory ModifyLaboratory
            {
                [DebuggerHidden()]
                get
                {
                    m_ModifyLaboratory = Create__Instance__(m_ModifyLaboratory);
                    return m_ModifyLaboratory;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ModifyLaboratory))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ModifyLaboratory);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public NewMacroCreationForm m_NewMacroCreationForm;

            public NewMacroCreationForm NewMacroCreationForm
            {
                [DebuggerHidden()]
                get
                {
                    m_NewMacroCreationForm = Create__Instance__(m_NewMacroCreationForm);
                    return m_NewMacroCreationForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_NewMacroCreationForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_NewMacroCreationForm);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public OrganismSpecificBreakpoints m_OrganismSpecificBreakpoints;

            public OrganismSpecificBreakpoints OrganismSpecificBreakpoints
            {
                [DebuggerHidden()]
                get
                {
                    m_OrganismSpecificBreakpoints = Create__Instance__(m_OrganismSpecificBreakpoints);
                    return m_OrganismSpecificBreakpoints;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_OrganismSpecificBreakpoints))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_OrganismSpecificBreakpoints);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public PrintResultsConfiguration m_PrintResultsConfiguration;

            public PrintResultsConfiguration PrintResultsConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_PrintResultsConfiguration = Create__Instance__(m_PrintResultsConfiguration);
                    return m_PrintResultsConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_PrintResultsConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_PrintResultsConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ProfileConfiguration m_ProfileConfiguration;

            public ProfileConfiguration ProfileConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_ProfileConfiguration = Create__Instance__(m_ProfileConfiguration);
                    return m_ProfileConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ProfileConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ProfileConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public QuickAnalysisSelection m_QuickAnalysisSelection;

            public QuickAnalysisSelection QuickAnalysisSelection
            {
                [DebuggerHidden()]
                get
                {
                    m_QuickAnalysisSelection = Create__Instance__(m_QuickAnalysisSelection);
                    return m_QuickAnalysisSelection;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_QuickAnalysisSelection))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_QuickAnalysisSelection);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportFooterConfiguration m_ReportFooterConfiguration;

            public ReportFooterConfiguration ReportFooterConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_ReportFooterConfiguration = Create__Instance__(m_ReportFooterConfiguration);
                    return m_ReportFooterConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ReportFooterConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ReportFooterConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportHeaderConfiguration m_ReportHeaderConfiguration;

            public ReportHeaderConfiguration ReportHeaderConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_ReportHeaderConfiguration = Create__Instance__(m_ReportHeaderConfiguration);
                    return m_ReportHeaderConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_ReportHeaderConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_ReportHeaderConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public SelectLaboratory m_SelectLaboratory;

            public SelectLaboratory SelectLaboratory
            {
                [DebuggerHidden()]
                get
                {
                    m_SelectLaboratory = Create__Instance__(m_SelectLaboratory);
                    return m_SelectLaboratory;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_SelectLaboratory))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_SelectLaboratory);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public SelectReportFields m_SelectReportFields;

            public SelectReportFields SelectReportFields
            {
                [DebuggerHidden()]
                get
                {
                    m_SelectReportFields = Create__Instance__(m_SelectReportFields);
                    return m_SelectReportFields;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_SelectReportFields))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_SelectReportFields);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public SystemConfiguration m_SystemConfiguration;

            public SystemConfiguration SystemConfiguration
            {
                [DebuggerHidden()]
                get
                {
                    m_SystemConfiguration = Create__Instance__(m_SystemConfiguration);
                    return m_SystemConfiguration;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_SystemConfiguration))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_SystemConfiguration);
                }
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public CALNEVIO_MainForm m_CALNEVIO_MainForm;

            public CALNEVIO_MainForm CALNEVIO_MainForm
            {
                [DebuggerHidden()]
                get
                {
                    m_CALNEVIO_MainForm = Create__Instance__(m_CALNEVIO_MainForm);
                    return m_CALNEVIO_MainForm;
                }
                [DebuggerHidden()]
                set
                {
                    if (ReferenceEquals(value, m_CALNEVIO_MainForm))
                        return;
                    if (value != null)
                        throw new ArgumentException("Property can only be set to Nothing");
                    Dispose__Instance__(ref m_CALNEVIO_MainForm);
                }
            }

            [ThreadStatic()]
            private static Hashtable m_FormBeingCreated;

            [DebuggerHidden()]
            private static T Create__Instance__<T>(T Instance) where T : Form, new()
            {
                if (Instance == null || Instance.IsDisposed)
                {
                    if (m_FormBeingCreated != null)
                    {
                        if (m_FormBeingCreated.ContainsKey(typeof(T)))
                        {
                            throw new InvalidOperationException(Utils.GetResourceString("WinForms_RecursiveFormCreate"));
                        }
                    }
                    else
                    {
                        m_FormBeingCreated = new Hashtable();
                    }

                    m_FormBeingCreated.Add(typeof(T), null);
                    try
                    {
                        return new T();
                    }
                    catch (System.Reflection.TargetInvocationException ex) when (ex.InnerException is object)
                    {
                        string BetterMessage = Utils.GetResourceString("WinForms_SeeInnerException", ex.InnerException.Message);
                        throw new InvalidOperationException(BetterMessage, ex.InnerException);
                    }
                    finally
                    {
                        m_FormBeingCreated.Remove(typeof(T));
                    }
                }
                else
                {
                    return Instance;
                }
            }

            [DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance) where T : Form
            {
                instance.Dispose();
                instance = null;
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public MyForms()
            {
            }

            /// <summary>
            /// Returns whether or not the current My.Forms instance is equal to the given object.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override bool Equals(object o)
            {
                return base.Equals(o);
            }

            /// <summary>
            /// Returns a hash function for the current instance of My.Forms.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            /// <summary>
            /// Gets the type for the current instance.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            internal new Type GetType()
            {
                return typeof(MyForms);
            }

            /// <summary>
            /// Returns the string representation of this instance.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            public override string ToString()
            {
                return base.ToString();
            }

        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        [MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
        internal sealed class MyWebServices
        {
            /// <summary>
            /// Returns whether or not the object is equal to the given object.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            public override bool Equals(object o)
            {
                return base.Equals(o);
            }

            /// <summary>
            /// Returns a hash function for the current instance.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            /// <summary>
            /// Gets the type for the current instance.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            internal new Type GetType()
            {
                return typeof(MyWebServices);
            }

            /// <summary>
            /// Returns the string representation of this instance.
            /// </summary>
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden()]
            public override string ToString()
            {
                return base.ToString();
            }

            [DebuggerHidden()]
            private static T Create__Instance__<T>(T instance) where T : new()
            {
                if (instance == null)
                    return new T();
                return instance;
            }

            [DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance)
            {
                instance = default;
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public MyWebServices()
            {
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        [ComVisible(false)]
        internal sealed class ThreadSafeObjectProvider<T> where T : new()
        {
            [ThreadStatic]
            private static T m_ThreadStaticValue;
            internal T GetInstance
            {
                [DebuggerHidden()]
                get
                {
                    if (m_ThreadStaticValue == null)
                        m_ThreadStaticValue = new T();
                    return m_ThreadStaticValue;
                }
            }

            [DebuggerHidden()]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public ThreadSafeObjectProvider()
            {
            }
        }
    }
}
