/*
 * Checks on the UI thread that frmMain keeps the two counts apart: AddAufrufKNV adds 1 and 2 to
 * give 3, while AddAufrufVLB's count stays at 1.
 */
using System.Windows.Forms;
using BelleTro;
using Xunit;

namespace BelleTro.Tests
{
    public class FormTests
    {
        [Fact]
        public void frmMain_ZaehltAufrufeJeQuelle()
        {
            UiThread.Run(() =>
            {
                using (frmMain objForm = new frmMain())
                {
                    objForm.Minimize();
                    objForm.AddAufrufKNV(1);
                    objForm.AddAufrufKNV(2);
                    objForm.AddAufrufVLB(1);
                    // Controls[name] finds the labels by the Name set in InitializeComponent.
                    Assert.Equal("Aufrufe KNV: 3", objForm.Controls["lblAufrufeKNV"].Text);
                    Assert.Equal("Aufrufe VLB: 1", objForm.Controls["lblAufrufeVLB"].Text);
                }
            });
        }
    }
}
