using System;
using System.Runtime.InteropServices;
using TM59Wizard.Data;
namespace TM59Wizard.RunAsDll
{

    /// <summary>
    /// Registered COM clients bind to this Guid, so changing it breaks them.
    /// </summary>
    [Guid("5412975C-7027-4866-8BA4-FB84BF6654D2")]// This is the server class. The server object of this class is defined by its interface
    [ClassInterface(ClassInterfaceType.None)] //This attribute tells .NET engine that the default interface of the C# class should be excluded. Default interface contain public method and property members of the C# class.
    [ComSourceInterfaces(typeof(TM59WizardAppEvents))] // This attribute specifies the interface that contains the source (event) methods raised by the server class. This attribute can specify more than one event source interface.

    public class TM59WizardApp : TM59WizardAppInterface
    {
        /// <summary>
        /// Must be called before RunTM59Wizard so MainTBD holds the document and path.
        /// </summary>
        public void SetPointer(TBD.TBDDocument doc, string path)
        {
            MainTBD.setTBD(doc, path);
        }
        public void RunTM59Wizard()
        {
            // Blocks in Application.Run until the form closes. STAThread only applies at process
            // entry, so the caller's thread apartment is used here.
            Program.Main();
        }
    }
}
