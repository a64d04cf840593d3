using System;
using System.Windows.Forms;
using System.Xml.Schema;
using Microsoft.VisualBasic;

namespace XMLConverter
{
    public partial class XMLView : UserControl
    {

        /// <summary>
        /// Shows any exception from building the schema tree as an error box instead of letting it
        /// propagate to the caller.
        /// </summary>
        private void AddSchemaItems(XmlSchema ScheElm, TreeNode NodeParent)
        {
            try
            {
                AddSchemaItems(ScheElm, NodeParent, "");
            }
            catch (Exception ex)
            {
                // The dialog is titled as a validation error, whatever exception was actually
                // thrown.
                MessageBox.Show(ex.Message, "XSD Schema Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }
    }
}
