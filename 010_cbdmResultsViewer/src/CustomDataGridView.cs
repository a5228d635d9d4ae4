/*
 * A grid that intercepts the Return key before normal key processing, raises EnterKeyPress with a
 * carriage-return character instead, and returns true so the grid's own Enter handling never runs.
 */
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;
using System.ComponentModel.Design;

namespace cbdmResultsViewer
{
	internal class CustomDataGridView : DataGridView
	{

		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			if (keyData == Keys.Return)
			{
				if (EnterKeyPress != null)
				{
					// Subscribers receive a null sender.
					EnterKeyPress(null, new KeyPressEventArgs('\r'));
				}
				return true;

			}
			
			return base.ProcessCmdKey(ref msg, keyData);

		}

		public delegate void EnterKeyPressEventHandler(object sender, KeyPressEventArgs e);
		public EnterKeyPressEventHandler EnterKeyPress;

	}

}
