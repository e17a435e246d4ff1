// Stand-in for the MIDETRA DTM GUI library: the parameter control with its interface and style,
// the drawing helpers and the read/write request of the framework.
using System.Windows.Forms;

namespace MIDETRA.DTM
{
    public class ReadWriteRequestedEventArgs : System.EventArgs
    {
        public enum ReadWriteModes
        {
            GetDeviceConfiguration
        }

        public ReadWriteRequestedEventArgs(ReadWriteModes a_mode, string a_treeId)
        {
            Mode = a_mode;
            TreeId = a_treeId;
        }

        public ReadWriteModes Mode { get; private set; }
        public string TreeId { get; private set; }
    }
}

namespace MIDETRA.DTM.GUI.Interface
{
    public enum ParamStyle
    {
        Normal,
        NotDef
    }

    public interface IParameterControl
    {
        bool ItemVisible { get; set; }
        ParamStyle ParameterStyle { get; set; }
    }
}

namespace MIDETRA.DTM.GUI.ParameterControl
{
    /// <summary>
    /// Suspends and resumes the layout and drawing of a control.
    /// </summary>
    public static class CGUIHelpers
    {
        public static void SuspendDrawing(Control a_control)
        {
            a_control.SuspendLayout();
        }

        public static void ResumeDrawing(Control a_control)
        {
            a_control.ResumeLayout();
            a_control.Invalidate(true);
        }
    }
}

namespace MIDETRA.DTM.PrivateFunctions
{
    /// <summary>
    /// Shows the value of the function argument with its ParameterId.
    /// </summary>
    public class ParameterControl : UserControl, MIDETRA.DTM.GUI.Interface.IParameterControl
    {
        private readonly Label m_value = new Label { Dock = DockStyle.Fill };
        private bool m_itemVisible = true;

        public ParameterControl()
        {
            Controls.Add(m_value);
        }

        public string ParameterId { get; set; }
        public string LabelText { get; set; }
        public string HelpText { get; set; }
        public string ElementLayout { get; set; }
        public MIDETRA.DTM.GUI.Interface.ParamStyle ParameterStyle { get; set; }

        public string Value
        {
            get { return m_value.Text; }
            set { m_value.Text = value; }
        }

        /// <summary>
        /// The control's own visibility, whatever its parents show.
        /// </summary>
        public bool ItemVisible
        {
            get { return m_itemVisible; }
            set { Visible = value; }
        }

        protected override void SetVisibleCore(bool value)
        {
            m_itemVisible = value;
            base.SetVisibleCore(value);
        }
    }
}
