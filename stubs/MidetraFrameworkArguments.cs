// Stand-in for the DTM framework's function argument and application environment, which the
// framework fills and hands to each private function and GUI control.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace MIDETRA.DTM.PrivateFunctions
{
    /// <summary>
    /// A function argument whose properties the host sets. RawDisplayList entries read
    /// "value: text".
    /// </summary>
    public class CFunctionArgument : IFunctionArgument
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public string Value { get; set; }
        public string DefaultValue { get; set; }
        public string[] RawDisplayList { get; set; }
        public TTreeItemFlags TreeItemFlags { get; set; }
        public TDataSource DataSource { get; set; }
        public IkaParameterFlags ParameterFlags { get; set; }
        public string Comment { get; set; }
        public string CommunicationItem { get; set; }

        public CFunctionArgument()
        {
            Value = string.Empty;
            RawDisplayList = new string[0];
        }

        public int IntValue
        {
            get { return int.Parse(Value, CultureInfo.InvariantCulture); }
            set { Value = value.ToString(CultureInfo.InvariantCulture); }
        }

        public double DoubleValue
        {
            get { return double.Parse(Value, CultureInfo.InvariantCulture); }
            set { Value = value.ToString(CultureInfo.InvariantCulture); }
        }

        /// <summary>
        /// The display list entry of the value, or Nothing when the list lacks it.
        /// </summary>
        public string DisplayEntry
        {
            get { return Array.Find(RawDisplayList, e => e.Split(':')[0].Trim() == Value); }
        }

        public string DisplayValue
        {
            get
            {
                string entry = DisplayEntry;
                return entry == null ? Value : entry.Substring(entry.IndexOf(':') + 1).Trim();
            }
        }

        public CFunctionArgument Clone()
        {
            return (CFunctionArgument)MemberwiseClone();
        }
    }

    public class CAppEnvironment : IAppEnvironment
    {
        public string AppPath { get; set; }
        public string Language { get; set; }
        public string AppropriateGuiLabel { get; set; }
        public ICommunication Communication { get; set; }
        public TCurrentAction CurrentAction { get; set; }

        public virtual DialogResult ShowMessage(string a_text, string a_caption, MessageBoxButtons a_buttons, MessageBoxIcon a_icon, MessageBoxDefaultButton a_defaultButton)
        {
            return MessageBox.Show(a_text, a_caption, a_buttons, a_icon, a_defaultButton);
        }
    }
}
