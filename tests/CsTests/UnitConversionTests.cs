/*
 * Tests the unit conversion functions against the unit tables of the data model in the test output
 * folder, with a recording environment that answers messages instead of showing them. Each test
 * builds an argument array from strings, calls the function under test and reads the same array
 * back, since the functions write converted values and the new unit into it. The message count
 * shows whether a failure was reported. The CalculateFormula tests trace its text arithmetic
 * through brackets, signs, decimal commas and operator order.
 */
using System;
using System.IO;
using MIDETRA.DTM.PrivateFunctions;
using Xunit;
using PF = ESK4a_PrivateFunctions.ESK4a_PrivateFunctions;
using UC = ESK4a_PrivateFunctions.ESK4A_UnitConversion;

namespace CsTests
{
    /// <summary>
    /// Unit codes of XMLData/DTMDataModel.xml: degC 32, degF 33, K 35; bar 7, mbar 8, psi 6.
    /// </summary>
    public class UnitConversionTests
    {
        /// <summary>
        /// xunit creates a new instance for each test, so Shown starts at zero and an AppPath
        /// change stays within one test.
        /// </summary>
        private readonly RecordingEnvironment m_env = new RecordingEnvironment();

        // The copy functions: [0] count n, [1..n] settings, [n+1] source, then DoUnitConversion's
        // arguments: table, new unit, current unit, values.

        private void AssertCopiesAndConvertsWithinAClass(Func<IFunctionArgument[], IAppEnvironment, bool> a_function)
        {
            // Count 2 with settings "0","0", then source "5", table, new unit K, current unit
            // degF, and values 212 and -40.
            CFunctionArgument[] args = Args.Of("2", "0", "0", "5", "UnitTable", "35", "33", "212", "-40");
            Assert.True(a_function(args, m_env));
            Assert.Equal("5", args[1].Value);
            Assert.Equal("5", args[2].Value);
            // The current-unit argument takes the new unit, so a second call would find nothing
            // left to convert.
            Assert.Equal("35", args[6].Value);
            // 212 degF is (212-32)*5/9 = 100 degC, which is 373.15 K; likewise -40 degF gives -40
            // degC, which is 233.15 K.
            Assert.Equal(373.15, args[7].DoubleValue, 9);
            Assert.Equal(233.15, args[8].DoubleValue, 9);
            Assert.Equal(0, m_env.Shown);
        }

        [Fact]
        public void CopyValuesAndDoUnitConversionCopiesAndConvertsWithinAClass()
        {
            AssertCopiesAndConvertsWithinAClass(PF.CopyValuesAndDoUnitConversion);
        }

        [Fact]
        public void CopyValuesAndDoUnitConversionExCopiesAndConvertsWithinAClass()
        {
            AssertCopiesAndConvertsWithinAClass(PF.CopyValuesAndDoUnitConversionEx);
        }

        [Fact]
        public void CopyValuesAndDoUnitConversionOnlyChangesTheUnitAcrossClasses()
        {
            // Pressure unit bar asked for a temperature in degC: the classes differ, so only the
            // unit code changes and 100 is kept as it stands.
            CFunctionArgument[] args = Args.Of("1", "0", "5", "UnitTable", "7", "32", "100");
            Assert.True(PF.CopyValuesAndDoUnitConversion(args, m_env));
            Assert.Equal("5", args[1].Value);
            Assert.Equal("7", args[5].Value);
            Assert.Equal("100", args[6].Value);
        }

        // After an upload only values read from the device, or flagged Remote, are converted.

        private void AssertConvertsDeviceAndRemoteValuesOnly(Func<IFunctionArgument[], IAppEnvironment, bool> a_function)
        {
            // From bar to mbar: the first value comes from the device and the third is flagged
            // Remote, while the second has neither mark.
            CFunctionArgument[] args = Args.Of("1", "0", "5", "UnitTable", "8", "7", "1", "2", "3");
            args[6].DataSource = TDataSource.Device;
            args[8].ParameterFlags = IkaParameterFlags.Remote;
            Assert.True(a_function(args, m_env));
            Assert.Equal("5", args[1].Value);
            Assert.Equal("8", args[5].Value);
            // 1 bar becomes 1000 mbar and 3 becomes 3000, but the unmarked 2 keeps its text.
            Assert.Equal(1000, args[6].DoubleValue, 9);
            Assert.Equal("2", args[7].Value);
            Assert.Equal(3000, args[8].DoubleValue, 9);
        }

        [Fact]
        public void CopyValuesAndDoUnitConversionAfterUploadLeavesLocalValues()
        {
            AssertConvertsDeviceAndRemoteValuesOnly(PF.CopyValuesAndDoUnitConversionAfterUpload);
        }

        [Fact]
        public void CopyValuesAndDoUnitConversionAfterUploadExLeavesLocalValues()
        {
            AssertConvertsDeviceAndRemoteValuesOnly(PF.CopyValuesAndDoUnitConversionAfterUploadEx);
        }

        [Fact]
        public void DoUnitConversionAfterUploadSetsTheUnitWhenNoValueIsToConvert()
        {
            // The single value has no device source or Remote flag, yet the unit code still moves
            // to mbar.
            CFunctionArgument[] args = Args.Of("UnitTable", "8", "7", "2");
            Assert.True(UC.DoUnitConversionAfterUpload(args, m_env));
            Assert.Equal("8", args[2].Value);
            Assert.Equal("2", args[3].Value);
        }

        // DoUnitConversion: table, new unit, current unit, values, then "%name%" placeholder pairs.

        [Fact]
        public void DoUnitConversionSkipsInfAndStopsAtThePlaceholders()
        {
            // 0 degC becomes 273.15 K, "-Inf" is left as it is, and nothing from "%X%" onward is
            // touched, not even the plain "5".
            CFunctionArgument[] args = Args.Of("UnitTable", "35", "32", "0", "-Inf", "%X%", "5");
            Assert.True(UC.DoUnitConversion(args, m_env));
            Assert.Equal(273.15, args[3].DoubleValue, 9);
            Assert.Equal("-Inf", args[4].Value);
            Assert.Equal("%X%", args[5].Value);
            Assert.Equal("5", args[6].Value);
        }

        [Fact]
        public void DoUnitConversionWithoutDataModelShowsItIsNotFound()
        {
            // A fresh GUID folder under the temp path cannot hold the data model, so loading
            // fails.
            m_env.AppPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "dtm");
            CFunctionArgument[] args = Args.Of("UnitTable", "7", "8", "1500");
            Assert.False(UC.DoUnitConversion(args, m_env));
            Assert.Equal("DataModel.xml not found!", m_env.Text);
            // The failure leaves both the unit code and the value unchanged.
            Assert.Equal("8", args[2].Value);
            Assert.Equal("1500", args[3].Value);
        }

        [Fact]
        public void DoUnitConversionFailsForAnUnknownTableOrUnit()
        {
            // An unknown table fails silently, but an unknown unit in a known table shows one
            // message.
            Assert.False(UC.DoUnitConversion(Args.Of("NoTable", "7", "8", "1500"), m_env));
            Assert.Equal(0, m_env.Shown);
            Assert.False(UC.DoUnitConversion(Args.Of("UnitTable", "99", "8", "1500"), m_env));
            Assert.Equal(1, m_env.Shown);
        }

        // CalculateFormula

        [Fact]
        public void CalculateFormulaEvaluatesBracketsInnermostFirst()
        {
            // The innermost brackets go first: 2+1 = 3 and 4-1 = 3, then 3*3 = 9, and 2*9 = 18.
            Assert.Equal(18, UC.CalculateFormula(2, "2*((VALUE+1)*(4-1))"), 9);
        }

        [Fact]
        public void CalculateFormulaTakesANegativeValueAsASign()
        {
            // With VALUE -40, the text holds a leading minus that must be read as a sign: -72*5/9
            // = -40, and in the BASE formula -72+32 = -40.
            Assert.Equal(-40, UC.CalculateFormula(-40, "(VALUE-32)*5/9"), 9);
            Assert.Equal(-40, UC.CalculateFormula(-40, "BASE*9/5+32"), 9);
        }

        [Fact]
        public void CalculateFormulaReadsDecimalCommasAndExponents()
        {
            // "1,5" is read as 1.5, giving 3. The second case has the intermediate 0.00001, which
            // default double formatting writes with an exponent.
            Assert.Equal(3, UC.CalculateFormula(2, "VALUE*1,5"), 9);
            Assert.Equal(-0.99999, UC.CalculateFormula(0.01, "VALUE/1000-1"), 9);
        }

        [Fact]
        public void CalculateFormulaReplacesOnlyTheOperationAtHand()
        {
            // Replacing every copy of the text of one step would break these results. "2*3" also
            // sits inside "12*3", "8/2" occurs twice, "5+5" is inside "15+5", and "9-1" is inside
            // "0.9-1".
            Assert.Equal(42, UC.CalculateFormula(2, "VALUE*3+12*3"), 9);
            Assert.Equal(0.25, UC.CalculateFormula(8, "VALUE/2/8/2"), 9);
            Assert.Equal(30, UC.CalculateFormula(5, "VALUE+5+15+5"), 9);
            Assert.Equal(6.1, UC.CalculateFormula(9, "VALUE-1-0.9-1"), 9);
            // Eleven bracketed constants add up to 66, and with 1*2 the result is 68.
            Assert.Equal(68, UC.CalculateFormula(1, "VALUE*2+(1)+(2)+(3)+(4)+(5)+(6)+(7)+(8)+(9)+(10)+(11)"), 9);
        }

        [Fact]
        public void CalculateFormulaGoesOnSubtractingPastANegativeResult()
        {
            // 10-20 gives -10, and that leading minus must not stop the next step: -10-5 = -15.
            Assert.Equal(-15, UC.CalculateFormula(10, "VALUE-20-5"), 9);
        }

        [Fact]
        public void CalculateFormulaWorksFromTheLeftAmongOperatorsOfOneRank()
        {
            // Left to right: (10-2)+3 = 11, not 10-5; (8/2)*2 = 8, not 2; and 5-(-3)+1 = 9.
            Assert.Equal(11, UC.CalculateFormula(10, "VALUE-2+3"), 9);
            Assert.Equal(8, UC.CalculateFormula(8, "VALUE/2*2"), 9);
            Assert.Equal(9, UC.CalculateFormula(-3, "5-VALUE+1"), 9);
        }

        [Fact]
        public void CalculateFormulaRefusesAFormulaWithoutKeyword()
        {
            // Neither VALUE nor BASE appears in the formula.
            Assert.Throws<ArgumentException>(() => UC.CalculateFormula(1, "2*3"));
        }

        [Fact]
        public void CalculateFormulaRefusesABadCharacter()
        {
            Assert.Throws<ArgumentException>(() => UC.CalculateFormula(1, "VALUE%2"));
        }

        [Fact]
        public void CalculateFormulaRefusesUnpairedBrackets()
        {
            Assert.Throws<ArgumentException>(() => UC.CalculateFormula(1, "(VALUE"));
            // The bracket counts match here, but the closing bracket comes before its opening one.
            Assert.Throws<ArgumentException>(() => UC.CalculateFormula(1, "VALUE)*(2"));
        }

        // Unit lists and factor formulas

        [Fact]
        public void GetUnitListListsTheUnitsOfEachClassInTurn()
        {
            // Each named class's units are listed in turn, comma-separated: pressure bar, mbar,
            // psi, then degC, degF, K.
            Assert.Equal("7,8,6,32,33,35", UC.GetUnitList(Args.Of("UnitTable", "Pressure", "Temperature"), m_env));
        }

        [Fact]
        public void FactorFormulasConvertToAndFromTheBase()
        {
            string toBase = UC.GetToBaseFormula(Args.Of("1000"), m_env);
            string fromBase = UC.GetFromBaseFormula(Args.Of("1000"), m_env);
            Assert.Equal("VALUE*(1/1000)", toBase);
            Assert.Equal("BASE*1000", fromBase);
            // A factor of 1000 to the base gives 5/1000 = 0.005, and the from-base formula turns
            // 0.005 back into 5.
            Assert.Equal(0.005, UC.CalculateFormula(5, toBase), 9);
            Assert.Equal(5, UC.CalculateFormula(0.005, fromBase), 9);
        }
    }
}
