/*
 * Modal dialog in which a stream's source, a file path or URL, is typed into DeviceCombo.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Syralia {
    public class VideoCogStreamEditorDlg : Form {
        public ComboBox DeviceCombo;

        public VideoCogStreamEditorDlg() {
            this.DeviceCombo = new ComboBox { Location = new Point(12, 12), Size = new Size(360, 21) };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(216, 44) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(297, 44) };
            this.Controls.AddRange(new Control[] { this.DeviceCombo, ok, cancel });
            this.AcceptButton = ok;
            this.CancelButton = cancel;
            this.ClientSize = new Size(384, 79);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Stream";
        }
    }
}
