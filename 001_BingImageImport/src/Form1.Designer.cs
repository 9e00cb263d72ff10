namespace BingImageImport
{

    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class Form1 : System.Windows.Forms.Form
    {

        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Only dispose owned components on an explicit dispose, not when called from the
                // finalizer.
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Runs even if disposing the components throws, so the form's own handle is always
                // released.
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Stays null unless the designer adds components.
        /// </summary>
        private System.ComponentModel.IContainer components;

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            SuspendLayout();
            AutoScaleDimensions = new System.Drawing.SizeF(8.0f, 16.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(315, 14);
            Name = "Form1";
            Text = "BING IMAGE IMPORT";
            ResumeLayout(false);
        }
    }
}
