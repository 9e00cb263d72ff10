/*
 * Starts the Windows Forms program through the Visual Basic application framework: Main sets text
 * rendering, then hands its arguments to MyProject.Application.Run, which uses the settings from
 * this constructor and takes Form1 from OnCreateMainForm.
 */
#pragma warning disable CS8981
namespace BingImageImport.My
{

    /// <summary>
    /// The application framework behind My.Application: Form1 is the main form, and the program
    /// ends when it closes.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCode("MyTemplate", "11.0.0.0")]
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyApplication : global::Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
    {
        [global::System.STAThread()]
        [global::System.Diagnostics.DebuggerHidden()]
        internal static void Main(string[] Args)
        {
            // This must run before any window is created, so it comes ahead of Run.
            global::System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(UseCompatibleTextRendering);
            MyProject.Application.Run(Args);
        }

        [global::System.Diagnostics.DebuggerStepThrough()]
        public MyApplication() : base(global::Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        {
            // Each launch runs as its own instance, so a second start with new arguments is not
            // handed to one already running.
            IsSingleInstance = false;
            EnableVisualStyles = true;
            SaveMySettingsOnExit = true;
            ShutdownStyle = global::Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses;
        }

        [global::System.Diagnostics.DebuggerStepThrough()]
        protected override void OnCreateMainForm()
        {
            // The framework calls this during Run, and closing the form set here ends the program,
            // as ShutdownStyle asks.
            MainForm = MyProject.Forms.Form1;
        }
    }
}
#pragma warning restore CS8981
