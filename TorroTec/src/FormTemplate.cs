using System.Windows.Forms;
using TorroTec.My.Icons;

namespace TorroTec
{
    /// <summary>
    /// Provides a base form template class that allows common events and attributes to be inherited from all application forms.
    /// </summary>
    public class FormTemplate : Form
    {
        /// <summary>
        /// General font used within CALNEVIO UI.
        /// </summary>
        public static System.Drawing.Font ScreenFont { get; set; }

        /// <summary>
        /// Keeps track of right-to-left UI layout setting
        /// </summary>
        public static RightToLeft Global_RightToLeft { get; set; }

        /// <summary>
        /// Converts UI right-to-left settings to boolean.
        /// </summary>
        private static bool Global_RightToLeftLayout => Global_RightToLeft == RightToLeft.Yes;

        /// <summary>
        /// Constructs a template for base application CALNEVIO forms
        /// </summary>
        public FormTemplate()
        {
            InitializeComponent();
            // The static settings are read at construction, so they must be set before any form is
            // created.
            Font = ScreenFont;
            RightToLeft = Global_RightToLeft;
            RightToLeftLayout = Global_RightToLeftLayout;

            // Translations, layout mirroring and fonts are applied on Load, after a derived
            // constructor has added its controls.
            Load += ApplyCultureSettings;
        }

        private void ApplyCultureSettings(object s, System.EventArgs e)
        {
            ApplyTranslations();
            ApplyRightToLeftSettings();
            // Every nested control gets ScreenFont explicitly, overriding fonts set in the
            // designer.
            this.ApplyFontChangesToControls(this.Controls);
            
            if (!DesignMode)
            {
                Icon = LibraryResources.Earth;
            }
        }

        public void ApplyRightToLeftSettings()
        {
            foreach (Control c in Controls)
            {
                UpdateRightToLeftSettings(c);
            }
        }

        /// <summary>
        /// Used by the base class to set general font for the UI.
        /// </summary>
        /// <param name="controlList"></param>
        private void ApplyFontChangesToControls(Control.ControlCollection controlList)
        {
            foreach (Control formControl in controlList)
            {
                formControl.Font = ScreenFont;

                if (formControl.HasChildren)
                    ApplyFontChangesToControls(formControl.Controls); 
            }
        }

        public void UpdateRightToLeftSettings(Control c)
        {
            c.RightToLeft = Global_RightToLeft;

            System.Type t = c.GetType();

            // Exact type checks mean subclasses of these controls do not get RightToLeftLayout
            // set.
            if (t == typeof(ListView))
            {
                ((ListView)c).RightToLeftLayout = Global_RightToLeftLayout; 
            }
            else if (t == typeof(TabControl))
            {
                ((TabControl)c).RightToLeftLayout = Global_RightToLeftLayout;
            }
            else if (t == typeof(TreeView))
            {
                ((TreeView)c).RightToLeftLayout = Global_RightToLeftLayout;
            }
            else if (t == typeof(Panel) || t == typeof(GroupBox) || t == typeof(TabPage))
            {
                // Children are mirrored horizontally inside the container, e.g. Left 10 and Width
                // 50 in a 200-wide panel gives Left 140. Each call mirrors again, so repeated
                // calls flip positions back.
                if (c.RightToLeft == RightToLeft.Yes)
                {
                    for (int i = 0, childControlCount = c.Controls.Count - 1; i <= childControlCount; i++)
                        c.Controls[i].Left = c.Width - (c.Controls[i].Left + c.Controls[i].Width);
                }
            }
           
            // Repeat this process for child controls
            foreach (Control childControl in c.Controls)
            {
                // Recursion runs after mirroring, so nested containers mirror their own children
                // relative to themselves.
                UpdateRightToLeftSettings(childControl);
            }
        }

       /// <summary>
       /// Used by the base class to set the active language within CALNEVIO.
       /// </summary>
        protected virtual void ApplyTranslations() { }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.ClientSize = new System.Drawing.Size(563, 329);
            this.Name = "FormTemplate";
            this.Text = "CALNEVIO";
            this.ResumeLayout(false);
        }
    
    }
    
}
