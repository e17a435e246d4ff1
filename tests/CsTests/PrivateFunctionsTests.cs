/*
 * Checks the static private functions of ESK4a_PrivateFunctions, reached through the alias PF.
 * Each function is called with arguments built by Args.Of from the given values in order, and with
 * a RecordingEnvironment as the host environment. That environment answers message boxes with
 * Answer and keeps the text, caption and buttons of the last box shown, along with a count of the
 * boxes. The dialog and error tests read these back to see what a function showed. The culture is
 * set to invariant before each test, so number and date texts compare as written.
 */
using System;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using MIDETRA.DTM.PrivateFunctions;
using Xunit;
using PF = ESK4a_PrivateFunctions.ESK4a_PrivateFunctions;

namespace CsTests
{
    public class PrivateFunctionsTests
    {
        /// <summary>
        /// xUnit builds a new instance of the class for each test, so every test starts with a
        /// fresh environment and Shown counts only its own messages.
        /// </summary>
        private readonly RecordingEnvironment m_env = new RecordingEnvironment();

        /// <summary>
        /// Runs before each test for the same reason, so the decimal point in values such as "2.5"
        /// and "12.5" holds whatever the machine's culture is.
        /// </summary>
        public PrivateFunctionsTests()
        {
            // The functions format numbers and dates with the current culture.
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        }

        // DateConversion, MyCreateRFC1123Date

        [Fact]
        public void DateConversionTurnsRfc1123IntoAGermanDate()
        {
            // Mode "1" in the first argument turns the RFC 1123 text in the second into
            // day.month.year: 1 February 2020 gives "01.02.2020".
            Assert.Equal("01.02.2020", PF.DateConversion(Args.Of("1", "Sat, 01 Feb 2020 00:00:00 GMT"), m_env));
        }

        [Fact]
        public void DateConversionTurnsAGermanDateIntoRfc1123()
        {
            // Mode "0" goes the other way, so this test and the one above invert each other.
            Assert.Equal("Sat, 01 Feb 2020 00:00:00 GMT", PF.DateConversion(Args.Of("0", "01.02.2020"), m_env));
        }

        [Fact]
        public void DateConversionKeepsAnUnparsableRfc1123TextAndGivesTodayForAnUnparsableGermanDate()
        {
            // Mode "1" with text that is not RFC 1123 gives that text back unchanged.
            Assert.Equal("01.02.2020", PF.DateConversion(Args.Of("1", "01.02.2020"), m_env));
            // Mode "0" with text that is no date yields today; only the date part is compared, as
            // the time of day is not fixed.
            string rfc = PF.DateConversion(Args.Of("0", "no date"), m_env);
            Assert.Equal(DateTime.Today, DateTime.ParseExact(rfc, "r", CultureInfo.InvariantCulture).Date);
        }

        [Fact]
        public void MyCreateRfc1123DateReadsDayBeforeMonthAndFallsBackToNow()
        {
            // "01.02.2020" must become 1 February, not 2 January, which shows that the day is read
            // first.
            Assert.Equal("Sat, 01 Feb 2020 00:00:00 GMT", PF.MyCreateRFC1123Date(Args.Of("01.02.2020"), m_env));
            string rfc = PF.MyCreateRFC1123Date(Args.Of("no date"), m_env);
            Assert.Equal(DateTime.Today, DateTime.ParseExact(rfc, "r", CultureInfo.InvariantCulture).Date);
        }

        // Dialogs

        private void AssertYesNoDialog(Func<IFunctionArgument[], IAppEnvironment, bool> a_dialog)
        {
            // Shared by MyOwnDialog and MyYesNoDlg: argument 0 is the message, argument 1 the
            // caption, and the box must offer Yes and No.
            m_env.Answer = DialogResult.Yes;
            Assert.True(a_dialog(Args.Of("Write now?", "Caption"), m_env));
            Assert.Equal("Write now?", m_env.Text);
            Assert.Equal("Caption", m_env.Caption);
            Assert.Equal(MessageBoxButtons.YesNo, m_env.Buttons);

            // With No as the answer, the same call gives false, so the result follows the answer
            // alone.
            m_env.Answer = DialogResult.No;
            Assert.False(a_dialog(Args.Of("Write now?", "Caption"), m_env));
        }

        [Fact]
        public void MyOwnDialogIsTrueOnlyForYes()
        {
            AssertYesNoDialog(PF.MyOwnDialog);
        }

        [Fact]
        public void MyYesNoDlgIsTrueOnlyForYes()
        {
            AssertYesNoDialog(PF.MyYesNoDlg);
        }

        [Fact]
        public void MyOwnMessageBoxShowsAnOkBoxAndIsFalse()
        {
            // An OK box offers no choice; the function returns false after showing exactly one
            // message.
            Assert.False(PF.MyOwnMessageBox(Args.Of("Failed", "Caption"), m_env));
            Assert.Equal(1, m_env.Shown);
            Assert.Equal("Failed", m_env.Text);
            Assert.Equal("Caption", m_env.Caption);
            Assert.Equal(MessageBoxButtons.OK, m_env.Buttons);
        }

        // ShowLFCParameters

        [Fact]
        public void ShowLfcParametersHidesBothReferencesForOne()
        {
            // The first argument selects: "1" hides arguments 1 and 2 in the tree, and the
            // function still returns true.
            CFunctionArgument[] args = Args.Of("1", "", "");
            Assert.True(PF.ShowLFCParameters(args, m_env));
            Assert.Equal(TTreeItemFlags.TTIF_HideTreeItem, args[1].TreeItemFlags);
            Assert.Equal(TTreeItemFlags.TTIF_HideTreeItem, args[2].TreeItemFlags);
        }

        [Fact]
        public void ShowLfcParametersShowsBothReferencesForZeroOnly()
        {
            CFunctionArgument[] args = Args.Of("2", "", "");
            // Both start hidden, so the call with "2" shows that a value other than 0 or 1 leaves
            // the flags as they are.
            args[1].TreeItemFlags = args[2].TreeItemFlags = TTreeItemFlags.TTIF_HideTreeItem;
            PF.ShowLFCParameters(args, m_env);
            Assert.Equal(TTreeItemFlags.TTIF_HideTreeItem, args[1].TreeItemFlags);

            args[0].Value = "0";
            // Only "0" clears both flags back to TTIF_None.
            Assert.True(PF.ShowLFCParameters(args, m_env));
            Assert.Equal(TTreeItemFlags.TTIF_None, args[1].TreeItemFlags);
            Assert.Equal(TTreeItemFlags.TTIF_None, args[2].TreeItemFlags);
        }

        // PostRead_OperatingFluidPhase: [0] measurement type, [1] check flag, [2..] selections

        private static CFunctionArgument[] FluidPhaseArgs(string a_flag, string a_default)
        {
            // Argument 2 holds 3, which the list of 1 and 2 lacks, while argument 3 holds 2, which
            // the list has; both share the given DefaultValue.
            CFunctionArgument[] args = Args.Of("0", a_flag, "3", "2");
            for (int i = 2; i < 4; i++)
            {
                args[i].RawDisplayList = new[] { "1: Gas", "2: Liquid" };
                args[i].DefaultValue = a_default;
            }
            return args;
        }

        [Fact]
        public void PostReadResetsAValueItsListLacksAndKeepsOneItHolds()
        {
            // With check flag "1", argument 2 falls back to its default of 1, and argument 3 keeps
            // 2.
            CFunctionArgument[] args = FluidPhaseArgs("1", "1");
            Assert.True(PF.PostRead_OperatingFluidPhase(args, m_env));
            Assert.Equal("1", args[2].Value);
            Assert.Equal("2", args[3].Value);
        }

        [Fact]
        public void PostReadChecksNothingUnlessTheFlagIsOne()
        {
            // With check flag "0", the selections are left alone, so the value 3 survives even
            // though the list lacks it.
            CFunctionArgument[] args = FluidPhaseArgs("0", "1");
            Assert.True(PF.PostRead_OperatingFluidPhase(args, m_env));
            Assert.Equal("3", args[2].Value);
        }

        [Fact]
        public void PostReadShowsTheErrorOfADefaultThatIsNoNumber()
        {
            // A DefaultValue of "Gas" is not a number: the function still returns true, but shows
            // one message captioned with the environment's AppropriateGuiLabel.
            m_env.AppropriateGuiLabel = "Fluid";
            Assert.True(PF.PostRead_OperatingFluidPhase(FluidPhaseArgs("1", "Gas"), m_env));
            Assert.Equal(1, m_env.Shown);
            Assert.Equal("Fluid", m_env.Caption);
        }

        // VerifyDevice

        [Fact]
        public void VerifyDevicePassesTheExpectedIdentity()
        {
            // The value read equals DefaultValue, the expected identity, so no message appears.
            CFunctionArgument[] args = Args.Of("4711");
            args[0].DefaultValue = "4711";
            Assert.True(PF.VerifyDevice(args, m_env));
            Assert.Equal(0, m_env.Shown);
        }

        [Fact]
        public void VerifyDeviceShowsTheDictionaryTextForAnotherIdentity()
        {
            // 4712 against the expected 4711 fails: the result is false, and the message is
            // captioned with the argument's Name.
            CFunctionArgument[] args = Args.Of("4712");
            args[0].DefaultValue = "4711";
            args[0].Name = "Device type";
            Assert.False(PF.VerifyDevice(args, m_env));
            Assert.Equal("The connected device is not the device of this DTM.", m_env.Text);
            Assert.Equal("Device type", m_env.Caption);
        }

        // CopyValues, IncreaseConversion, ConvertLinearizationValues

        [Fact]
        public void CopyValuesSetsEveryReferenceToTheLastArgument()
        {
            // The last argument's value, 9, is copied to every argument, itself included.
            CFunctionArgument[] args = Args.Of("1", "2", "9");
            Assert.True(PF.CopyValues(args, m_env));
            Assert.Equal(new[] { "9", "9", "9" }, Array.ConvertAll(args, a => a.Value));
        }

        [Fact]
        public void IncreaseConversionAddsForNonzeroAndSubtractsForZero()
        {
            // Mode "1" adds the step to the base, 10 + 2.5 = 12.5; mode "0" subtracts it, 10 - 2.5
            // = 7.5.
            Assert.Equal("12.5", PF.IncreaseConversion(Args.Of("1", "10", "2.5"), m_env));
            Assert.Equal("7.5", PF.IncreaseConversion(Args.Of("0", "10", "2.5"), m_env));
        }

        [Fact]
        public void ConvertLinearizationValuesMapsPercentAndMilliampereBothWays()
        {
            // Mode "1" turns 50 into 12 and mode "0" turns 12 back into 50, so the two modes
            // invert each other at this point.
            Assert.Equal("12", PF.ConvertLinearizationValues(Args.Of("1", "50"), m_env));
            Assert.Equal("50", PF.ConvertLinearizationValues(Args.Of("0", "12"), m_env));
        }

        [Fact]
        public void ArithmeticFunctionsReturnAnUnreadableBaseValueAsEntered()
        {
            // When the base value does not parse as a number, both modes of both functions return
            // it unchanged rather than failing.
            Assert.Equal("ten", PF.IncreaseConversion(Args.Of("1", "ten", "2.5"), m_env));
            Assert.Equal("ten", PF.IncreaseConversion(Args.Of("0", "ten", "2.5"), m_env));
            Assert.Equal("half", PF.ConvertLinearizationValues(Args.Of("1", "half"), m_env));
            Assert.Equal("half", PF.ConvertLinearizationValues(Args.Of("0", "half"), m_env));
        }
    }
}
