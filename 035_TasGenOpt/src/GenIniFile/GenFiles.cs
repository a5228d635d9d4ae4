/*
 * Writes the Files block of the initialisation file, with one sub-block per GenFileType member
 * naming its file. The template, input and configuration names come from the shared
 * TasGenCommSettings defaults. The log and output names are built from OutputMessageType member
 * names plus .txt.
 */
using System;
using System.CodeDom.Compiler;
using System.Text;
using TasGenComm;
using TasGenExecute;

namespace TasGenOpt.GenIniFile
{
    public static class GenFiles
    {
        static TasGenCommSettings _settings = TasGenCommSettings.Default;
        public static void WriteFiles(StringBuilder b)
        {
            b.AppendLine("Files {");

            // Enum.GetValues visits every member, so adding a member without a case in getFileName
            // makes this throw NotImplementedException.
            foreach (GenFileType val in Enum.GetValues(typeof(GenFileType)))
            {
                b.AppendLine(val.ToString() + " {");
                b.AppendLine("File1 = " + getFileName(val) + ";");
                b.AppendLine("}");
            }

            b.AppendLine("}\r\n");
        }

        static string getFileName(GenFileType t)
        {
            switch (t)
            {
                case GenFileType.Template:
                    return _settings.TemplateFileName;
                case GenFileType.Input:
                    return _settings.VariableFileName;
                case GenFileType.Log:
                    // The name follows the enum member's text, giving Error.txt here.
                    return OutputMessageType.Error.ToString() + ".txt";
                case GenFileType.Output:
                    return OutputMessageType.Output.ToString() + ".txt";
                case GenFileType.Configuration:
                    return _settings.ConfigFileName;
                default:
                    throw new NotImplementedException();
            }
        }

    }
}
