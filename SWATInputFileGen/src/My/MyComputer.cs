/*
 * Wrapper over the Visual Basic Computer object that adds no members of its own and is hidden from
 * the editor and debugger.
 */
using System.ComponentModel;
using System.Diagnostics;

using Microsoft.VisualBasic.Devices;

namespace SWAT_InputFileGen.My
{
    [EditorBrowsable(EditorBrowsableState.Never)]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "11.0.0.0")]
    internal class MyComputer : Computer
    {
        [DebuggerHidden]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public MyComputer()
        {
        }
    }

}
