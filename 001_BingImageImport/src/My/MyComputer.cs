/*
 * Declares the project's My.Computer type: a subclass of the Visual Basic Computer class whose
 * parameterless constructor only calls the base, so MyProject can create it through new().
 */
#pragma warning disable CS8981
namespace BingImageImport.My
{

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "11.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
    {
        [global::System.Diagnostics.DebuggerHidden()]
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer() : base()
        {
        }
    }
}
#pragma warning restore CS8981
