using System.Windows.Forms;

namespace MBUtils
{
    public class Dialogs
    {
        /// <summary>
        /// Displays the Save As dialog box and inserts the specified file name for the user into the Edit control.
        /// </summary>
        /// <param name="filter">
        /// <example>"All Files (*.*)|*.*"</example>
        /// </param>
        /// <param name="title">dialog title</param>
        /// <param name="folder">default folder</param>
        /// <param name="filename">default file name</param>
        /// <returns>the selected file path or <c>null</c> if canceled</returns>
        public static string GetSaveFilename(Form parent, string filter, string title, string folder, string filename)
        {
            // The using block disposes the dialog on both return paths.
            using (SaveFileDialog dlg = new SaveFileDialog())
            {
                dlg.InitialDirectory = folder;
                dlg.Filter = filter;
                dlg.Title = title;
                // The user is asked before an existing file is replaced, so the returned path has
                // already been confirmed for overwriting.
                dlg.OverwritePrompt = true;
                dlg.ValidateNames = true;
                dlg.FileName = filename;
                // Passing the parent makes the dialog modal to that form.
                // Any result other than OK, including closing the dialog, returns null.
                if (dlg.ShowDialog(parent) == DialogResult.OK)
                {
                    return dlg.FileName;
                }
                else
                {
                    return null;
                }
            }
        }
    }
}
