// Stand-in for the JALDETO GUI library: the translator of the DTM's dictionaries and the base of
// the private GUI controls, which does the framework's part of reading, checking and writing.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;
using MIDETRA.DTM;
using MIDETRA.DTM.PrivateFunctions;

namespace JALDETO.GUI
{
    /// <summary>
    /// Loads the dictionaries "name.language.txt" (key TAB text a line) from the DTM's installation
    /// folder, AppPath.
    /// </summary>
    public class CJaldetoPrivateGUITranslator
    {
        private readonly IAppEnvironment m_env;
        private readonly List<string> m_dictionaries = new List<string>();
        private readonly Dictionary<string, string> m_entries = new Dictionary<string, string>();

        public CJaldetoPrivateGUITranslator(IAppEnvironment a_env, string a_dictionary, bool a_bUnused)
        {
            m_env = a_env;
            if (!string.IsNullOrEmpty(a_dictionary))
            {
                m_dictionaries.Add(a_dictionary);
            }
        }

        public void AddDictionaryFile(string a_dictionary)
        {
            m_dictionaries.Add(a_dictionary);
        }

        public void RunTranslation(string a_language)
        {
            m_entries.Clear();
            foreach (string dictionary in m_dictionaries)
            {
                string path = Path.Combine(m_env.AppPath, dictionary + "." + a_language + ".txt");
                if (!File.Exists(path))
                {
                    continue;
                }
                foreach (string line in File.ReadAllLines(path, Encoding.UTF8))
                {
                    int tab = line.IndexOf('\t');
                    if (tab > 0)
                    {
                        m_entries[line.Substring(0, tab)] = line.Substring(tab + 1);
                    }
                }
            }
        }

        public string GetEntry(string a_key)
        {
            string entry;
            return m_entries.TryGetValue(a_key, out entry) ? entry : string.Empty;
        }
    }

    public class CJaldetoAuxPrivateGUIComm : UserControl, IExternGUIControl
    {
        public CJaldetoAuxPrivateGUIComm(IFunctionArgument[] a_args, IAppEnvironment a_env)
        {
            FunctionArguments = a_args;
            AppEnvironment = a_env;
            Translator = new CJaldetoPrivateGUITranslator(a_env, null, false);
        }

        public IFunctionArgument[] FunctionArguments { get; private set; }
        public IAppEnvironment AppEnvironment { get; private set; }
        public CJaldetoPrivateGUITranslator Translator { get; private set; }

        public event Action CommTransactionsFinished;
        public event Action<ICommunicationItemEventArgs> CommTransactionsFinishedWithError;

        public virtual void SetLanguage(string a_strLanguage)
        {
            Translator.RunTranslation(a_strLanguage);
        }

        /// <summary>
        /// Takes the values handed in into FunctionArguments, by ID, and shows them in the
        /// ParameterControls.
        /// </summary>
        public virtual void UpdateDataToExternalControl(IFunctionArgument[] a_parameters, IAppEnvironment a_env)
        {
            foreach (IFunctionArgument parameter in a_parameters)
            {
                IFunctionArgument arg = FindArgument(parameter.ID);
                if (arg != null)
                {
                    arg.Value = parameter.Value;
                }
            }
            ShowValues(this);
        }

        public virtual void UpdateDataFromExternalControl(IFunctionArgument[] a_parameters, IAppEnvironment a_env)
        {
        }

        /// <summary>
        /// GetDeviceConfiguration reads the arguments that are not Local from the device.
        /// </summary>
        protected void RaiseReadWriteRequestedEvent(ReadWriteRequestedEventArgs a_args)
        {
            IFunctionArgument[] items = Array.FindAll(FunctionArguments, arg => arg.DataSource != TDataSource.Local);
            AppEnvironment.Communication.Read(items);
            AppEnvironment.CurrentAction = TCurrentAction.Read;
            Later(() => UpdateDataToExternalControl(items, AppEnvironment));
        }

        /// <summary>
        /// The framework's check: a Local argument with a display list that lacks its value is
        /// reset to its DefaultValue.
        /// </summary>
        protected void RaiseUpdateDataEvent()
        {
            IFunctionArgument[] accepted = Array.ConvertAll(FunctionArguments, arg =>
            {
                CFunctionArgument copy = ((CFunctionArgument)arg).Clone();
                if (copy.DataSource == TDataSource.Local && copy.RawDisplayList.Length > 0 && copy.DisplayEntry == null)
                {
                    copy.Value = copy.DefaultValue;
                }
                return (IFunctionArgument)copy;
            });
            UpdateDataFromExternalControl(accepted, AppEnvironment);
            UpdateDataToExternalControl(accepted, AppEnvironment);
        }

        protected void WriteToDevice(IFunctionArgument[] a_args)
        {
            Finish(AppEnvironment.Communication.Write(a_args));
        }

        protected void ReadFromDevice(IFunctionArgument[] a_args)
        {
            Finish(AppEnvironment.Communication.Read(a_args));
        }

        private void Finish(ICommunicationItemEventArgs a_refusal)
        {
            Later(() =>
            {
                if (a_refusal == null)
                {
                    if (CommTransactionsFinished != null) CommTransactionsFinished();
                }
                else if (CommTransactionsFinishedWithError != null)
                {
                    CommTransactionsFinishedWithError(a_refusal);
                }
            });
        }

        private IFunctionArgument FindArgument(string a_id)
        {
            return Array.Find(FunctionArguments, arg => arg.ID == a_id);
        }

        private void ShowValues(Control a_parent)
        {
            foreach (Control ctrl in a_parent.Controls)
            {
                ParameterControl paramCtrl = ctrl as ParameterControl;
                if (paramCtrl == null)
                {
                    ShowValues(ctrl);
                    continue;
                }
                IFunctionArgument arg = FindArgument(paramCtrl.ParameterId);
                if (arg != null)
                {
                    paramCtrl.Value = arg.DisplayValue;
                }
            }
        }

        /// <summary>
        /// Runs the action once the current call has returned, as a real transaction ends later.
        /// </summary>
        private static void Later(Action a_action)
        {
            Timer timer = new Timer { Interval = 1 };
            timer.Tick += (sender, e) =>
            {
                timer.Dispose();
                a_action();
            };
            timer.Start();
        }
    }
}
