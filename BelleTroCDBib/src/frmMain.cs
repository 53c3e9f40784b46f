/*
 * Keeps one running call counter per source and shows both in labels. The constructor builds the
 * labels and writes the zero counts. Each Add method adds to its own field and rewrites both
 * labels. Minimize shows the form in minimized state.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace BelleTro
{
    /// <summary>
    /// Info form of one clsCDBib: counts the calls made to the wholesaler (KNV) and to the CD (VLB).
    /// </summary>
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class frmMain : System.Windows.Forms.Form
    {
        private IContainer components;
        internal Label lblAufrufeKNV;
        internal Label lblAufrufeVLB;
        private int intAufrufeKNV;
        private int intAufrufeVLB;

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblAufrufeKNV = new Label();
            lblAufrufeVLB = new Label();
            SuspendLayout();
            // 
            // lblAufrufeKNV
            // 
            lblAufrufeKNV.Location = new Point(12, 15);
            lblAufrufeKNV.Name = "lblAufrufeKNV";
            lblAufrufeKNV.Size = new Size(260, 20);
            lblAufrufeKNV.TabIndex = 0;
            // 
            // lblAufrufeVLB
            // 
            lblAufrufeVLB.Location = new Point(12, 42);
            lblAufrufeVLB.Name = "lblAufrufeVLB";
            lblAufrufeVLB.Size = new Size(260, 20);
            lblAufrufeVLB.TabIndex = 1;
            // 
            // frmMain
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(284, 77);
            Controls.Add(lblAufrufeKNV);
            Controls.Add(lblAufrufeVLB);
            Name = "frmMain";
            Text = "CD-Bibliographie";
            ResumeLayout(false);
        }

        public frmMain()
        {
            InitializeComponent();
            Anzeigen();
        }

        public void Minimize()
        {
            WindowState = FormWindowState.Minimized;
            Show();
        }

        /// <summary>
        /// Anzahl is added as given; FormTests adds 1 and then 2 and expects the label "Aufrufe
        /// KNV: 3".
        /// </summary>
        public void AddAufrufKNV(int Anzahl)
        {
            intAufrufeKNV += Anzahl;
            Anzeigen();
        }

        public void AddAufrufVLB(int Anzahl)
        {
            intAufrufeVLB += Anzahl;
            Anzeigen();
        }

        /// <summary>
        /// Both labels are written from the fields, and the labels exist only after
        /// InitializeComponent, which is why the constructor calls that first.
        /// </summary>
        private void Anzeigen()
        {
            lblAufrufeKNV.Text = "Aufrufe KNV: " + intAufrufeKNV;
            lblAufrufeVLB.Text = "Aufrufe VLB: " + intAufrufeVLB;
        }
    }
}
