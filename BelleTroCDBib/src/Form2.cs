/*
 * A small test form: clicking the button builds a new clsCDBib, gives it a fixed ProgID, points it
 * at a local SQL Server database with integrated security and runs the KNV ISBN search on the text
 * typed into the box. The form shows no result itself, and the value returned by the search is not
 * used.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace BelleTro
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class Form2 : System.Windows.Forms.Form
    {
        /// <summary>
        /// InitializeComponent never assigns this, so it stays null and Dispose skips it.
        /// </summary>
        private IContainer components;
        private Button _Button1;
        private TextBox _SuchISBN;

        // Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
                // This sits in finally so the base form is disposed even when disposing the
                // components throws.
                base.Dispose(disposing);
            }
        }

        // Für Windows Form-Designer ist die folgende Prozedur erforderlich
        // Kann mit dem Windows Form-Designer modifiziert werden.
        // Verwenden Sie nicht den Code-Editor zur Bearbeitung.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            Button1 = new Button();
            SuchISBN = new TextBox();
            SuspendLayout();
            // 
            // Button1
            // 
            Button1.Location = new Point(308, 39);
            Button1.Name = "Button1";
            Button1.Size = new Size(74, 27);
            Button1.TabIndex = 0;
            Button1.Text = "Button1";
            Button1.UseVisualStyleBackColor = true;
            // 
            // SuchISBN
            // 
            SuchISBN.Location = new Point(71, 46);
            SuchISBN.Name = "SuchISBN";
            SuchISBN.Size = new Size(198, 20);
            SuchISBN.TabIndex = 1;
            // 
            // Form2
            // 
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(550, 227);
            Controls.Add(SuchISBN);
            Controls.Add(Button1);
            Name = "Form2";
            Text = "Form2";
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual Button Button1
        {
            get
            {
                return _Button1;
            }

            // Button1_Click is unhooked from the old button before it is hooked to the new one, so
            // assigning a button again never leaves two subscriptions. Synchronized makes the
            // setter lock on the form instance.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Button1 != null)
                {
                    _Button1.Click -= Button1_Click;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += Button1_Click;
                }
            }
        }

        internal virtual TextBox SuchISBN
        {
            get
            {
                return _SuchISBN;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SuchISBN = value;
            }
        }
        public Form2()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Each click makes a fresh clsCDBib, and its constructor opens its own minimized info
        /// form. Because the last argument is true, SetConnection ignores the user name and
        /// password passed here and uses Windows authentication.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            clsCDBib objCDBib = new clsCDBib();
            objCDBib.ProgID = "071013091241";
            objCDBib.SetConnection(@"(local)\quavetix", "librasvva", "sa", "<password>", true);
            objCDBib.KNV_Search_ISBN(SuchISBN.Text);
        }
    }
}
