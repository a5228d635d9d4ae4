/*
 * Main has an empty body, so starting the program returns at once without reading args or running
 * anything.
 */
using Microsoft.CodeAnalysis.Scripting;
using Microsoft.CodeAnalysis.CSharp.Scripting;
using Microsoft.CodeAnalysis.Scripting.Hosting;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.Emit;

namespace TasGenComm
{
    class Program
    {
        static void Main(string[] args)
        {
            
        }
    }
}
