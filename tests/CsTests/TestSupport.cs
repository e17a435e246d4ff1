using System;
using System.IO;
using System.Windows.Forms;
using MIDETRA.DTM.PrivateFunctions;

namespace CsTests
{
    /// <summary>
    /// Records the one message the code shows and answers it, instead of showing a real box.
    /// AppPath is the test output folder, which holds XMLData/DTMDataModel.xml and the dictionary
    /// (CodeBase, as xunit runs a shadow copy of the assembly from elsewhere).
    /// </summary>
    public class RecordingEnvironment : CAppEnvironment
    {
        public DialogResult Answer = DialogResult.OK;
        public int Shown;
        public string Text;
        public string Caption;
        public MessageBoxButtons Buttons;

        public RecordingEnvironment()
        {
            AppPath = Path.GetDirectoryName(new Uri(typeof(RecordingEnvironment).Assembly.CodeBase).LocalPath);
            Language = "en";
        }

        public override DialogResult ShowMessage(string a_text, string a_caption, MessageBoxButtons a_buttons, MessageBoxIcon a_icon, MessageBoxDefaultButton a_defaultButton)
        {
            Shown++;
            Text = a_text;
            Caption = a_caption;
            Buttons = a_buttons;
            return Answer;
        }
    }

    public static class Args
    {
        /// <summary>The arguments the framework hands in, one for each value.</summary>
        public static CFunctionArgument[] Of(params string[] a_values)
        {
            CFunctionArgument[] args = new CFunctionArgument[a_values.Length];
            for (int i = 0; i < args.Length; i++)
            {
                args[i] = new CFunctionArgument { Value = a_values[i] };
            }
            return args;
        }
    }
}
