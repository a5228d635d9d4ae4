/*
 * Keeps one process-wide table of named double results, created lazily through Instance. The
 * static SetValue and the instance SetValue2 both write into the same dictionary on that single
 * object, adding a new name or overwriting an existing one. Outputs stays null until one of them
 * runs or its setter is used, so ToString needs a prior write before it has a dictionary to
 * enumerate.
 */
using System.Collections.Generic;
using System.Text;

namespace TasGenComm
{
    public class ScriptOutput
    {
        private static ScriptOutput _instance;
        private Dictionary<string, double> _outputs;
        public static ScriptOutput Instance
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new ScriptOutput();
                }
                return _instance;
            }
        }

        public Dictionary<string, double> Outputs
        {
            get
            {
                return _outputs;
            }
            set
            {
                _outputs = value;
            }
        }


        private ScriptOutput()
        {

        }

        /// <summary>
        /// Example: SetValue("Cost", 3.5) followed by SetValue("Cost", 4) leaves a single entry,
        /// Cost = 4.
        /// </summary>
        public static void SetValue(string Name, double Value)
        {
            if (ScriptOutput.Instance.Outputs == null)
            {
                ScriptOutput.Instance.Outputs = new Dictionary<string, double>();
            }

            if (!ScriptOutput.Instance.Outputs.ContainsKey(Name))
            {
                ScriptOutput.Instance.Outputs.Add(Name, Value);
            }
            else
            {
                ScriptOutput.Instance.Outputs[Name] = Value;
            }
        }

        public void SetValue2(string Name, double Value)
        {
            if (Outputs == null)
            {
                Outputs = new Dictionary<string, double>();
            }

            if (!Outputs.ContainsKey(Name))
            {
                Outputs.Add(Name, Value);
            }
            else
            {
                Outputs[Name] = Value;
            }
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();

            foreach (var item in Outputs)
            {
                // Each entry becomes one line such as Cost::4, in the dictionary's enumeration
                // order.
                sb.AppendLine(item.Key + "::" + item.Value);
            }

            return sb.ToString();
        }
    }
}
