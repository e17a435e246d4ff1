using System;
using System.Windows.Forms;
using JALDETO.GUI;

namespace ESK4a_PrivateFunctions
{
	public class ESK4a_PrivateFunctions
	{
		//Custom functions

		public static string DateConversion(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			DateTime dt;
			System.Globalization.CultureInfo MyCultureInfo = new System.Globalization.CultureInfo("de-DE");
			// A nonzero first argument turns an RFC1123 string into dd.MM.yyyy; zero turns a
			// German-culture date into RFC1123.
			if (a_args[0].IntValue != 0)
			{
				try
				{
					// RFC1123Pattern is the same for every culture, so taking it from CurrentInfo
					// does not depend on the user's locale.
					dt = DateTime.ParseExact(a_args[1].Value, System.Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture);

					return dt.ToString("dd.MM.yyyy");
				}
				catch (Exception)
				{
					// An unparsable input is given back as it is, so no date is shown that the
					// text does not hold.
					return a_args[1].Value;
				}
			}
			else
			{
				try
				{
					dt = DateTime.Parse(a_args[1].Value, MyCultureInfo);
					return dt.ToString(System.Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture);
				}
				catch (Exception)
				{
					dt = DateTime.Now;
					return dt.ToString(System.Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture);
				}
			}
		}

		//Custom Device building blocks

		public static void WriteProtectionMsgBox(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
		}

		public static string MyCreateRFC1123Date(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			DateTime dt;
			string sTime;

			try
			{
				System.Globalization.CultureInfo MyCultureInfo = new System.Globalization.CultureInfo("de-DE");
				// Input is read with German day-month order, so 01.02.2020 means 1 February.
				dt = DateTime.Parse(a_args[0].Value, MyCultureInfo);
				sTime = dt.ToString(System.Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture);
			}
			catch (Exception)
			{
				dt = DateTime.Now;
				sTime = dt.ToString(System.Globalization.DateTimeFormatInfo.CurrentInfo.RFC1123Pattern, System.Globalization.CultureInfo.InvariantCulture);
			}

			return sTime;

		}

		public static bool MyOwnDialog(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			DialogResult res;

			// The first argument is the message text and the second the caption; only Yes returns
			// true, and closing the dialog counts as No.
			res = a_env.ShowMessage(a_args[0].Value, a_args[1].Value, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
			if (res == DialogResult.Yes)
			{
				return true;
			}

			return false;
		}

		public static bool MyYesNoDlg(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			DialogResult res;

			res = a_env.ShowMessage(a_args[0].Value, a_args[1].Value, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
			if (res == DialogResult.Yes)
			{
				return true;
			}

			return false;
		}

		//true Yes, false No

		public static bool MyOwnMessageBox(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			DialogResult res;

			// With only an OK button the result can never be Yes, so this always returns false.
			res = a_env.ShowMessage(a_args[0].Value, a_args[1].Value, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
			if (res == DialogResult.Yes)
			{
				return true;
			}

			return false;
		}

		public static bool ShowLFCParameters(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			//a_args[0] is the Ac/Dc123 branch item
			//a_args[1] is the Dc2 comm ref
			//a_args[2] is the Dc3 comm ref
			
			if (a_args[0].IntValue == 1)
			{
				for (int i = 1; i <= 2; i++)
				{
					// Only the hide bit is toggled; other tree item flags on the two references
					// are left as they are.
					if ((a_args[i].TreeItemFlags & MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TTIF_HideTreeItem) != MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TTIF_HideTreeItem)
					{
						a_args[i].TreeItemFlags |= MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TTIF_HideTreeItem;
					}
				}
			}
			else
			{
				// Values other than 0 and 1 leave the visibility unchanged.
				if (a_args[0].IntValue == 0)
				{
					for (int i = 1; i <= 2; i++)
					{
						if ((a_args[i].TreeItemFlags & MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TTIF_HideTreeItem) == MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TTIF_HideTreeItem)
						{
							a_args[i].TreeItemFlags &= ~MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TTIF_HideTreeItem;
						}
					}
				}
			}

			return true;
		}

		public static bool PostRead_OperatingFluidPhase(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// The selections are checked only when the flag in a_args[1] is 1; any other value
			// leaves them untouched and still reports success.
			if (a_args[1].IntValue != 1)
			{
				return true;
			}

			try
			{
				string rd;
				// Both branches below reset in the same way, so the measurement type read here
				// does not change the result.
				bool bMeasType = a_args[0].IntValue == 0;
				for (int i = 2; i < a_args.Length; i++)
				{
					// Membership is a substring test on the joined list, so a value of 1 also
					// matches when only 10 or 21 is listed; only values absent as text are reset.
					rd = string.Join(";", a_args[i].RawDisplayList);
					if (bMeasType)
					{
						if (!rd.Contains(a_args[i].IntValue.ToString()))
						{
							// Resetting to the default throws if DefaultValue is not an integer
							// string; the catch below shows the message, and arguments already
							// reset stay reset.
							a_args[i].IntValue = int.Parse(a_args[i].DefaultValue);
						}
					}
					else
					{
						if (!rd.Contains(a_args[i].IntValue.ToString()))
						{
							a_args[i].IntValue = int.Parse(a_args[i].DefaultValue);
						}
					}
				}
			}
			catch (Exception ex)
			{
				a_env.ShowMessage(ex.Message, a_env.AppropriateGuiLabel, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
			}

			return true;
		}

		public static bool VerifyDevice(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// Identity passes only when the read value equals the expected default exactly
			// (ordinal string equality); any difference shows the translated failure message and
			// returns false.
			if (a_args[0].DefaultValue == a_args[0].Value)
			{
				return true;
			}
			else
			{
				CJaldetoPrivateGUITranslator pfunc_trans = new CJaldetoPrivateGUITranslator(a_env, "PrFunc_ha45be01", false);
				pfunc_trans.RunTranslation(a_env.Language);
				a_env.ShowMessage(pfunc_trans.GetEntry("msg_IdentificationFailed"), a_args[0].Name, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
				return false;
			}
		}

		public static bool CopyValues(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// a_args[0], a_args[1], ... a_args[n] contains all referneces and a_args[n+1] contains the target "reference" with the value wich has to be set to a_args[0] - a_args[n] references

			for (int i = 0; i <= a_args.Length - 1; i++)
			{
				// The last argument is the source and is also inside the loop, so it is assigned
				// to itself; every other argument receives its IntValue.
				a_args[i].IntValue = a_args[a_args.Length - 1].IntValue;
			}

			return true;
		}

		public static bool CopyValuesAndDoUnitConversion(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// a_args[0] contains the number of parameters
			// a_args[1] ... a_args[n] contains all referneces in an ordnung: setting, unit, factor, reference, unit, factor, etc.
			// a_args[n+1] contains the target "reference" with the value wich has to be set to a_args[1] .. a_args[n] references
			// a_args[n+2] need for Unit conversion, include devId and Default Unit comRef
			// factor for unit conversion: static length: 9; dynamic length: 10

			int paranum = a_args[0].IntValue;
			for (int i=1; i<= paranum; i++)
			{
				// Each setting 1..paranum takes the value at paranum + 1. With paranum = 3, args
				// 1-3 receive args[4].IntValue and args[5] onward are the conversion arguments.
				a_args[i].IntValue = a_args[paranum + 1].IntValue;
			}

			// Everything after the copy target (from index paranum + 2 onward) goes to the
			// conversion routine as its own array, so its length is a_args.Length - paranum - 2; a
			// paranum that is too large makes this size negative or the copy index run past the
			// end.
			MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_argsConv = new MIDETRA.DTM.PrivateFunctions.IFunctionArgument[a_args.Length - paranum - 2];
			int count = 0;
			for(int i = (paranum + 2) ; i < a_args.Length ; i++)
			{
				a_argsConv[count]=a_args[i];
				count = count + 1;
			}
			ESK4A_UnitConversion.DoUnitConversion(a_argsConv, a_env);
			return true;
		}

		public static bool CopyValuesAndDoUnitConversionEx(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// a_args[0] contains the number of parameters
			// a_args[1] ... a_args[n] contains all referneces in an ordnung: setting, unit, factor, reference, unit, factor, etc.
			// a_args[n+1] contains the target "reference" with the value wich has to be set to a_args[1] .. a_args[n] references
			// a_args[n+2] need for Unit conversion, include devId and Default Unit comRef
			// factor for unit conversion: static length: 9; dynamic length: 10

			int paranum = a_args[0].IntValue;
			for (int i = 1; i <= paranum; i++)
			{
				a_args[i].IntValue = a_args[paranum + 1].IntValue;
			}

			MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_argsConv = new MIDETRA.DTM.PrivateFunctions.IFunctionArgument[a_args.Length - paranum - 2];
			int count = 0;
			for (int i = (paranum + 2); i < a_args.Length; i++)
			{
				a_argsConv[count] = a_args[i];
				count = count + 1;
			}
			ESK4A_UnitConversion.DoUnitConversion(a_argsConv, a_env);
			return true;
		}

		public static bool CopyValuesAndDoUnitConversionAfterUpload(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// a_args[0] contains the number of parameters
			// a_args[1] ... a_args[n] contains all referneces in an ordnung: setting, unit, factor, reference, unit, factor, etc.
			// a_args[n+1] contains the target "reference" with the value wich has to be set to a_args[1] .. a_args[n] references
			// a_args[n+2] need for Unit conversion, include devId and Default Unit comRef
			// factor for unit conversion: static length: 9; dynamic length: 10

			int paranum = a_args[0].IntValue;
			for (int i = 1; i <= paranum; i++)
			{
				a_args[i].IntValue = a_args[paranum + 1].IntValue;
			}

			MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_argsConv = new MIDETRA.DTM.PrivateFunctions.IFunctionArgument[a_args.Length - paranum - 2];
			int count = 0;
			for (int i = (paranum + 2); i < a_args.Length; i++)
			{
				a_argsConv[count] = a_args[i];
				count = count + 1;
			}
			ESK4A_UnitConversion.DoUnitConversionAfterUpload(a_argsConv, a_env);
			return true;
		}

		public static bool CopyValuesAndDoUnitConversionAfterUploadEx(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			// a_args[0] contains the number of parameters
			// a_args[1] ... a_args[n] contains all referneces in an ordnung: setting, unit, factor, reference, unit, factor, etc.
			// a_args[n+1] contains the target "reference" with the value wich has to be set to a_args[1] .. a_args[n] references
			// a_args[n+2] need for Unit conversion, include devId and Default Unit comRef
			// factor for unit conversion: static length: 9; dynamic length: 10

			int paranum = a_args[0].IntValue;
			for (int i = 1; i <= paranum; i++)
			{
				a_args[i].IntValue = a_args[paranum + 1].IntValue;
			}

			MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_argsConv = new MIDETRA.DTM.PrivateFunctions.IFunctionArgument[a_args.Length - paranum - 2];
			int count = 0;
			for (int i = (paranum + 2); i < a_args.Length; i++)
			{
				a_argsConv[count] = a_args[i];
				count = count + 1;
			}
			ESK4A_UnitConversion.DoUnitConversionAfterUpload(a_argsConv, a_env);
			return true;
		}

		//modify a base value with an increment

		public static string IncreaseConversion(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			string sReturnValue;
			// A nonzero first argument adds the increment to the base value, zero subtracts it:
			// base 10, increment 2.5 gives 12.5 or 7.5.
			if (a_args[0].IntValue != 0)
			{
				try
				{
					double dValue = a_args[1].DoubleValue + a_args[2].DoubleValue;
					sReturnValue = dValue.ToString();
				}
				catch (Exception)
				{
					// On failure the base value is returned as entered, without the offset.
					sReturnValue = a_args[1].Value;
				}
			}
			else
			{
				try
				{
					double dValue = a_args[1].DoubleValue - a_args[2].DoubleValue;
					sReturnValue = dValue.ToString();
				}
				catch (Exception)
				{
					sReturnValue = a_args[1].Value;
				}
			}

			return sReturnValue;
		}

		public static string ConvertLinearizationValues(MIDETRA.DTM.PrivateFunctions.IFunctionArgument[] a_args, MIDETRA.DTM.PrivateFunctions.IAppEnvironment a_env)
		{
			string sReturnValue;
			if (a_args[0].IntValue != 0)
			{
				//convert % linearization in mA
				//input = a_args[1].DoubleValue / 100 * 16 + 4
				try
				{
					// Maps 0-100 % onto the 4-20 mA span: 50 % gives 50 / 100 * 16 + 4 = 12 mA.
					double dValue = a_args[1].DoubleValue / 100 * 16 + 4;
					// ToString without a culture uses the current culture, so the decimal
					// separator follows the user's regional settings.
					sReturnValue = dValue.ToString();
				}
				catch (Exception)
				{
					sReturnValue = a_args[1].Value;
				}
			}
			else
			{
				//convert mA linearization in %
				//input = (a_args[1].DoubleValue - 4) * 100 / 16
				try
				{
					// Inverse mapping: 12 mA gives (12 - 4) * 100 / 16 = 50 %; values below 4 mA
					// give negative percent.
					double dValue = (a_args[1].DoubleValue - 4) * 100 / 16;
					sReturnValue = dValue.ToString();
				}
				catch (Exception)
				{
					sReturnValue = a_args[1].Value;
				}
			}

			return sReturnValue;
		}
	}
}
