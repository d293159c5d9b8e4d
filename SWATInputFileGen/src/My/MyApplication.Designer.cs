using System.ComponentModel;
using System.Windows.Forms;

using Microsoft.VisualBasic.ApplicationServices;

namespace SWAT_InputFileGen.My
{
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "11.0.0.0")]
    internal class MyApplication : ApplicationBase
    {
        public MyApplication()
        {
        }
    }

}
