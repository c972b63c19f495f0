using System.Windows.Forms;

namespace TorroTec
{
    public class FormHelper
    {
        /// <summary>
        /// Opens a single child form in a modal state, and sets the parent as its owner.
        /// </summary>
        /// <param name="parent">The parent form, which may be set to null</param>
        public static DialogResult ShowModalChild(Form parent, Form child, 
            bool showInTaskBar = false, 
            FormStartPosition childFormStartPosition = FormStartPosition.CenterParent)
        {
            // The parent becomes owner only when given; otherwise the dialog centres on the screen
            // and ignores childFormStartPosition.
            if (parent != null)
            {
                child.Owner = parent;
                child.StartPosition = childFormStartPosition; // Form in center of parent form
                child.ShowInTaskbar = showInTaskBar;          // Hide from taskbar
            }
            else
            {
                child.StartPosition = FormStartPosition.CenterScreen; // Center on the screen
                child.ShowInTaskbar = showInTaskBar;                  // Hide from taskbar
            }

            var childResult = child.ShowDialog();
            // ShowDialog blocks until the child closes, so the parent is reactivated only after
            // that.
            parent?.Activate(); // restore the parent activation state
            
            return childResult;
        }
    }
}
