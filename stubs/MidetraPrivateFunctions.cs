// Stand-in for the MIDETRA DTM framework's private function contracts (MIDETRA.DTM.PrivateFunctions):
// the argument, environment and control types that the DTM framework hands to private functions.
using System;
using System.Windows.Forms;

namespace MIDETRA.DTM.PrivateFunctions
{
    [Flags]
    public enum TTreeItemFlags
    {
        TTIF_None = 0,
        TTIF_HideTreeItem = 1
    }

    public enum TDataSource
    {
        Local,
        Device
    }

    [Flags]
    public enum IkaParameterFlags
    {
        None = 0,
        Remote = 1
    }

    public enum TCurrentAction
    {
        None,
        Read
    }

    public interface IFunctionArgument
    {
        string ID { get; }
        string Name { get; }
        string Value { get; set; }
        string DefaultValue { get; }
        int IntValue { get; set; }
        double DoubleValue { get; set; }
        string DisplayValue { get; }
        string[] RawDisplayList { get; }
        TTreeItemFlags TreeItemFlags { get; set; }
        TDataSource DataSource { get; }
        IkaParameterFlags ParameterFlags { get; }
        string Comment { get; }
        string CommunicationItem { get; }
    }

    /// <summary>
    /// The device connection: each call answers Nothing when every item went through, else the
    /// refusal of the first item that the device did not take.
    /// </summary>
    public interface ICommunication
    {
        ICommunicationItemEventArgs Read(IFunctionArgument[] a_items);
        ICommunicationItemEventArgs Write(IFunctionArgument[] a_items);
    }

    public interface IAppEnvironment
    {
        DialogResult ShowMessage(string a_text, string a_caption, MessageBoxButtons a_buttons, MessageBoxIcon a_icon, MessageBoxDefaultButton a_defaultButton);
        string AppPath { get; }
        string Language { get; }
        string AppropriateGuiLabel { get; }
        ICommunication Communication { get; }
        TCurrentAction CurrentAction { get; set; }
    }

    public interface IExternGUIControl
    {
        void SetLanguage(string a_strLanguage);
        void UpdateDataToExternalControl(IFunctionArgument[] a_parameters, IAppEnvironment a_env);
        void UpdateDataFromExternalControl(IFunctionArgument[] a_parameters, IAppEnvironment a_env);
    }

    public interface ICommunicationItemEventArgs
    {
        int[] ResponseCode { get; }
        string ResponseCodeText { get; }
        int DeviceStatus { get; }
        int CommunicationStatus { get; }
        string Item { get; }
    }
}
