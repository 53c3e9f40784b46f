/*
 * Shows a bar and caption for a run of known length. ProzBarStart must come first to set the range
 * 0..Anzahl. Each ProzBarInit then moves the bar and writes "position/maximum: text", and
 * ProzBarEnde closes the form.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace BelleTro
{
    /// <summary>
    /// Progress window of search_isbn_stapel: one step per queued ISBN.
    /// </summary>
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class frmProzessbar : System.Windows.Forms.Form
    {
        private IContainer components;
        internal ProgressBar ProzBar;
        internal Label lblText;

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
            ProzBar = new ProgressBar();
            lblText = new Label();
            SuspendLayout();
            // 
            // ProzBar
            // 
            ProzBar.Location = new Point(12, 12);
            ProzBar.Name = "ProzBar";
            ProzBar.Size = new Size(360, 23);
            ProzBar.TabIndex = 0;
            // 
            // lblText
            // 
            lblText.Location = new Point(12, 44);
            lblText.Name = "lblText";
            lblText.Size = new Size(360, 20);
            lblText.TabIndex = 1;
            // 
            // frmProzessbar
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(384, 75);
            Controls.Add(ProzBar);
            Controls.Add(lblText);
            Name = "frmProzessbar";
            Text = "ISBN-Stapel";
            ResumeLayout(false);
        }

        public frmProzessbar()
        {
            InitializeComponent();
        }

        public void ProzBarStart(int Anzahl)
        {
            ProzBar.Minimum = 0;
            ProzBar.Maximum = Anzahl;
            ProzBar.Value = 0;
        }

        public void ProzBarInit(int Position, string Text)
        {
            // A Position outside 0..Maximum throws ArgumentOutOfRangeException; after
            // ProzBarStart(3), ProzBarInit(2, "x") shows "2/3: x".
            ProzBar.Value = Position;
            lblText.Text = Position + "/" + ProzBar.Maximum + ": " + Text;
            // Repaints at once, so the caption updates even while the caller keeps the UI thread
            // busy between steps.
            Refresh();
        }

        public void ProzBarEnde()
        {
            Close();
        }
    }
}
