/*
 * Converts numeric argument values between units listed in a unit table of an XML data model, and
 * evaluates the small text formulas that table stores for each unit. DoUnitConversion loads the
 * model, takes the table named by the first argument, may substitute placeholder texts in it, and
 * when both unit codes share a unit class sends each value through GetNewUnitValue, which applies
 * the previous unit's ToBase formula and then the new unit's FromBase formula. CalculateFormula
 * puts the value into a formula, checks it with FormulaConsistent, lifts each bracket into a
 * numbered sub-term, and hands the rest to CalculateTerm, which evaluates division, multiplication
 * and addition as text rewrites. DoUnitConversionAfterUpload filters the arguments before calling
 * DoUnitConversion, GetUnitList lists unit codes by class, and GetToBaseFormula and
 * GetFromBaseFormula build factor formulas in the keyword form CalculateFormula expects.
 */
using System;
using Microsoft.VisualBasic;
using SAMSON.TurboDataSet;
using MIDETRA.DTM.PrivateFunctions;

namespace ESK4a_PrivateFunctions
{
    /// <summary>
    /// Holds only static members and keeps no state between calls; each conversion or unit list
    /// reads the data model file again.
    /// </summary>
    public class ESK4A_UnitConversion
    {
        /// <summary>
        /// Returns a_Formula evaluated with a_Value in place of the keyword BASE, or of VALUE when
        /// BASE does not occur. Keywords match case-sensitively and only one kind is replaced, so a
        /// formula holding both leaves VALUE as text and fails the consistency check. Throws
        /// ArgumentException when neither keyword occurs or the substituted text fails
        /// FormulaConsistent.
        /// </summary>
        public static double CalculateFormula(double a_Value, string a_Formula)
        {
            // Holds each bracket's inner text under the keys T0, T1, and so on, in the order
            // brackets are lifted; CalculateTerm looks the texts up by these keys.
            Collection components = new Collection();
            string Term;
            int TermStopChar;
            int TermStartChar;
            int CloseBracketIndex;

            if (a_Formula.IndexOf("BASE") != -1)
            {
                // A negative value is put in brackets, so it becomes its own sub-term: with
                // a_Value -5 and formula "BASE*2", the term "(-5)*2" is lifted to "$T0*2", T0
                // evaluates to -5 and the result is -10. The VALUE branch below works the same
                // way.
                if (a_Value >= 0)
                {
                    Term = a_Formula.Replace("BASE", a_Value.ToString());
                }
                else
                {
                    Term = a_Formula.Replace("BASE", "(" + a_Value.ToString() + ")");
                }

            } 
            else if (a_Formula.IndexOf("VALUE") != -1)
            {
                if (a_Value >= 0)
                {
                    Term = a_Formula.Replace("VALUE", a_Value.ToString());
                }
                else
                {
                    Term = a_Formula.Replace("VALUE", "(" + a_Value.ToString() + ")");
                }
            } 
            else
            {
                throw (new ArgumentException("Invalid Formula String for Argument a_Formula!\r\nKeyword BASE or VALUE missed."));
            }
            
            // The value's text uses the current culture, and the formula may use either '.' or
            // ','. Both become the culture's decimal separator so double.Parse in CalculateTerm
            // reads them, which also means neither can serve as a thousands separator. With ',' as
            // separator, "BASE*0.5" becomes "...*0,5".
            Term = Term
                .Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                .Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);

            // Spaces and any letter other than E are rejected here, so a formula written with
            // blanks, or a value whose text holds other letters or symbols, ends in this
            // exception.
            if (!FormulaConsistent(Term))
            {
                throw(new ArgumentException("Formula not consistent!"));
            }

            //else exstracting brakets to evaluate! Evaluation from thje most inner part

            while (Term.IndexOf(")") != -1)
            {
                // Each pass scans from the start to the first ')' and keeps the last '(' seen
                // before it, which is the innermost pair: "2*(3+(4-1))" gives T0 = "4-1" and
                // "2*(3+$T0)", then T1 = "3+$T0" and "2*$T1". The consistency check guarantees
                // that a '(' precedes the first ')', so TermStartChar is not left at -1.
                TermStopChar = 0;
                TermStartChar = -1;
                CloseBracketIndex = -1;
                while (CloseBracketIndex == -1)
                {
                    if (Term[TermStopChar].ToString() == "(")
                    {
                        TermStartChar = TermStopChar;
                        TermStopChar++;
                    }
                    else if (Term[TermStopChar].ToString() == ")")
                    {
                        CloseBracketIndex = TermStopChar;
                    }
                    else
                    {
                        TermStopChar++;
                    }
                }
                //extracting and calc brakets of smallest arguments
                components.Add(
                    Term.Substring(TermStartChar + 1, CloseBracketIndex - TermStartChar - 1), 
                    "T" + components.Count.ToString(), null, null);

                // String.Replace swaps every copy of the same bracket text, so "(1+2)*(1+2)"
                // becomes "$T0*$T0" with one stored entry. A stored sub-term may itself contain
                // earlier keys, which CalculateTerm resolves when it recurses.
                Term = Term
                    .Replace(Term.Substring(TermStartChar, CloseBracketIndex - TermStartChar + 1), 
                    "$T" + (components.Count - 1).ToString());
            }
            
            //calc complete term without brakets
            return CalculateTerm(Term, components);
        }

        /// <summary>
        /// Evaluates a bracket-free term in fixed passes: every $T key is first replaced by the
        /// recursively computed value of its stored text, then all divisions, then all
        /// multiplications, then additions with subtractions folded in, and last any leftover sign.
        /// Each pass takes the leftmost operator, reads the number on each side of it, computes
        /// with double arithmetic and splices the result back as current-culture text, so later
        /// passes parse what earlier ones wrote. Operands are digits, the decimal separator and E
        /// exponents; an operand scan that meets any other character throws ArgumentException.
        /// </summary>
        private static double CalculateTerm(string a_Term, Collection a_TermVals)
        {

            double Result;
            string Term = a_Term;
            // Only the first character of the separator is compared in the operand scans.
            string DecSep = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator[0].ToString();
            string Key;
            int TermStopChar, TermStartChar;
            string LeftVal, RightVal;
            bool NegExist;

            //calc braket terms first

            // while replace to cut number with E+ in scientific format caused by DecSep wrong set in the OS
            while (Term.IndexOf("E+") != -1)
                Term = Term.Replace("E+", "E");

            while (Term.IndexOf("$T") != -1)
            {
                // The key is "T" plus the digits that directly follow "$T"; reading stops at the
                // first non-digit, so "$T12*3" yields key T12.
                Key = "T";
                TermStopChar = Term.Length - 1;
                TermStartChar = Term.IndexOf("$T") + 2;
                while (TermStartChar <= TermStopChar)
                {
                    if (Term[TermStartChar] >= '0' & Term[TermStartChar] <= '9')
                    {
                        Key = Key + Term[TermStartChar].ToString();
                        TermStartChar++;
                    }
                    else
                    {
                        break;
                    }
                }
                // The result is written back in the current culture, which can give exponent form
                // such as "1E-05". The "E+" removal keeps the '+' of "1E+20" from being read as an
                // addition. Only this key is replaced, so "$T1" leaves "$T10" as it is.
                Term = Term.Substring(0, Term.IndexOf("$T")) + CalculateTerm(a_TermVals[Key].ToString(), a_TermVals).ToString() + Term.Substring(TermStartChar);
                while (Term.IndexOf("E+") != -1)
                    Term = Term.Replace("E+", "E");
            }

            //calc divisions

            while (Term.IndexOf("/") != -1)
            {
                LeftVal = string.Empty;
                RightVal = string.Empty;
                // Walks left from the '/' collecting the left operand. A '-' joins it only at
                // index 0 or right after 'E', so "-6/3" takes "-6", while in "4-6/3" the '-' ends
                // the operand and remains as a subtraction.
                TermStopChar = Term.IndexOf("/") - 1;

                while (TermStopChar >= 0)
                {
                    if (Term[TermStopChar] >= '0' & Term[TermStopChar] <= '9' | Term[TermStopChar] == DecSep[0] | Term[TermStopChar] == 'E')
                    {
                        LeftVal = Term[TermStopChar].ToString() + LeftVal;
                    }
                    else if (Term[TermStopChar] == '+' | Term[TermStopChar] == '-' | Term[TermStopChar] == '*' | Term[TermStopChar] == '/')
                    {
                        if (Term[TermStopChar] == '-' & TermStopChar == 0)
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else if (Term[TermStopChar] == '-' & Term[TermStopChar - 1] == 'E')
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStopChar--;

                }

                TermStopChar = Term.Length - 1;
                // Walks right from the '/'. A '-' right after the operator is the divisor's sign
                // and one after 'E' is its exponent sign, so "6/-3" reads "-3". TermStartChar ends
                // on the first character after the divisor.
                TermStartChar = Term.IndexOf("/") + 1;

                while (TermStartChar <= TermStopChar)
                {
                    if (Term[TermStartChar] >= '0' & Term[TermStartChar] <= '9' | Term[TermStartChar] == DecSep[0] | Term[TermStartChar] == 'E')
                    {
                        RightVal = RightVal + Term[TermStartChar].ToString();
                    }
                    else if (Term[TermStartChar] == '+' | Term[TermStartChar] == '-' | Term[TermStartChar] == '*' | Term[TermStartChar] == '/')
                    {
                        if (TermStartChar == Term.IndexOf("/") + 1 & Term[TermStartChar] == '-')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        }
                        else if (Term[TermStartChar] == '-' & Term[TermStartChar - 1] == 'E')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStartChar++;

                }

                Result = (double.Parse(LeftVal) / double.Parse(RightVal));

                // The left operand's characters directly precede the '/', so cutting
                // LeftVal.Length characters before it and resuming at TermStartChar replaces
                // exactly "a/b"; with '.' as separator, "1/4+3" becomes "0.25+3".
                Term = Term.Substring(0, Term.IndexOf("/") - LeftVal.Length) + Result.ToString() + Term.Substring(TermStartChar);
            }

            while (Term.IndexOf("E+") != -1)
                Term = Term.Replace("E+", "E");

            //calc multiplication

            while (Term.IndexOf("*") != -1)
            {
                // All divisions are done before any multiplication, each from the left, so "8/2*2"
                // gives 8: a divisor is always the number right after its '/'.
                LeftVal = string.Empty;
                RightVal = string.Empty;
                // The operand scans below follow the same rules as for division.
                TermStopChar = Term.IndexOf("*") - 1;

                while (TermStopChar >= 0)
                {
                    if (Term[TermStopChar] >= '0' & Term[TermStopChar] <= '9' | Term[TermStopChar] == DecSep[0] | Term[TermStopChar] == 'E')
                    {
                        LeftVal = Term[TermStopChar].ToString() + LeftVal;
                    }
                    else if (Term[TermStopChar] == '+' | Term[TermStopChar] == '-' | Term[TermStopChar] == '*' | Term[TermStopChar] == '/')
                    {
                        if (Term[TermStopChar] == '-' & TermStopChar == 0)
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else if (Term[TermStopChar] == '-' & Term[TermStopChar - 1] == 'E')
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else
                        {

                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStopChar--;

                }

                TermStopChar = Term.Length - 1;
                TermStartChar = Term.IndexOf("*") + 1;

                while (TermStartChar <= TermStopChar)
                {
                    if (Term[TermStartChar] >= '0' & Term[TermStartChar] <= '9' | Term[TermStartChar] == DecSep[0] | Term[TermStartChar] == 'E')
                    {
                        RightVal = RightVal + Term[TermStartChar].ToString();
                    }
                    else if (Term[TermStartChar] == '+' | Term[TermStartChar] == '-' | Term[TermStartChar] == '*' | Term[TermStartChar] == '/')
                    {
                        if (TermStartChar == Term.IndexOf("*") + 1 & Term[TermStartChar] == '-')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        }
                        else if (Term[TermStartChar] == '-' & Term[TermStartChar - 1] == 'E')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        } 
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStartChar++;

                }

                Result = (double.Parse(LeftVal) * double.Parse(RightVal));

                // Only the operation just evaluated is replaced, between the operators that end its
                // operands, so "2*3+12*3" becomes "6+12*3".
                Term = Term.Substring(0, Term.IndexOf("*") - LeftVal.Length) + Result.ToString() + Term.Substring(TermStartChar);
            }

            while (Term.IndexOf("E+") != -1)
                Term = Term.Replace("E+", "E");

            //calc additions

            // A subtraction is added as the negative of its right operand, and "--" as a plus, so
            // that "10-2+3" is evaluated from the left as "10+-2+3". A minus at the start or after
            // an operator or 'E' is a sign and stays.
            Term = System.Text.RegularExpressions.Regex.Replace(Term, "(?<=[0-9" + System.Text.RegularExpressions.Regex.Escape(DecSep) + "])--?", m => m.Value == "--" ? "+" : "+-");
            // Each pass adds the two numbers around the leftmost '+', so "2.5+-4" (from "2.5-4")
            // gives "-1.5". A negative sum at the start is taken in by the next pass's left scan,
            // since a '-' at index 0 counts as a sign.
            while (Term.IndexOf("+") != -1)
            {
                LeftVal = string.Empty;
                RightVal = string.Empty;
                TermStopChar = Term.IndexOf("+") - 1;

                while (TermStopChar >= 0)
                {
                    if (Term[TermStopChar] >= '0' & Term[TermStopChar] <= '9' | Term[TermStopChar] == DecSep[0] | Term[TermStopChar] == 'E')
                    {
                        LeftVal = Term[TermStopChar].ToString() + LeftVal;
                    }
                    else if (Term[TermStopChar] == '+' | Term[TermStopChar] == '-' | Term[TermStopChar] == '*' | Term[TermStopChar] == '/')
                    {
                        if (Term[TermStopChar] == '-' & TermStopChar == 0)
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else if (Term[TermStopChar] == '-' & Term[TermStopChar - 1] == 'E')
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStopChar = TermStopChar - 1;

                }

                TermStopChar = Term.Length - 1;
                TermStartChar = Term.IndexOf("+") + 1;

                while (TermStartChar <= TermStopChar)
                {
                    if (Term[TermStartChar] >= '0' & Term[TermStartChar] <= '9' | Term[TermStartChar] == DecSep[0] | Term[TermStartChar] == 'E')
                    {
                        RightVal = RightVal + Term[TermStartChar].ToString();
                    }
                    else if (Term[TermStartChar] == '+' | Term[TermStartChar] == '-' | Term[TermStartChar] == '*' | Term[TermStartChar] == '/')
                    {
                        if (TermStartChar == Term.IndexOf("+") + 1 & Term[TermStartChar] == '-')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        }
                        else if (Term[TermStartChar] == '-' & Term[TermStartChar - 1] == 'E')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStartChar++;

                }

                Result = (double.Parse(LeftVal) + double.Parse(RightVal));

                Term = Term.Substring(0, Term.IndexOf("+") - LeftVal.Length) + Result.ToString() + Term.Substring(TermStartChar);
            }

            while (Term.IndexOf("E+") != -1)
                Term = Term.Replace("E+", "E");

            //calc subtractions

            // The additions above took in every subtraction that follows a digit, so a minus left
            // here is a sign, or follows a result such as "Infinity" from a division by zero, which
            // the loop below reports as an invalid formula.
            NegExist = false;
            // The leading sign is set aside in NegExist so that IndexOf("-") below finds only
            // operators and exponent signs.
            if (Term[0] == '-')
            {
                NegExist = true;
                Term = Term.Remove(0, 1);
            }

            while (Term.IndexOf("-") != -1)
            {
                LeftVal = string.Empty;
                RightVal = string.Empty;

                // Exponent signs are masked as "EM" so the next IndexOf finds only a subtraction;
                // the left and right scans accept 'M' as part of a number, and the operands are
                // unmasked before parsing.
                Term = Term.Replace("E-", "EM");

                // Only exponent minuses were present, so they are restored and the loop ends.
                if (Term.IndexOf("-")== -1)
                {
                    Term = Term.Replace("EM", "E-");
                    break;
                }

                TermStopChar = Term.IndexOf("-") - 1;

                while (TermStopChar >= 0)
                {
                    if (Term[TermStopChar] >= '0' & Term[TermStopChar] <= '9' | Term[TermStopChar] == DecSep[0] | Term[TermStopChar] == 'E' | Term[TermStopChar] == 'M')
                    {
                        LeftVal = Term[TermStopChar].ToString() + LeftVal;
                    }
                    else if (Term[TermStopChar] == '+' | Term[TermStopChar] == '-' | Term[TermStopChar] == '*' | Term[TermStopChar] == '/')
                    {
                        if (Term[TermStopChar] == '-' & TermStopChar == 0)
                        {
                            LeftVal = Term[TermStopChar].ToString() + LeftVal;
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }
                    TermStopChar = TermStopChar - 1;

                }

                LeftVal = LeftVal.Replace("EM", "E-");

                TermStopChar = Term.Length - 1;
                TermStartChar = Term.IndexOf("-") + 1;
                while (TermStartChar <= TermStopChar)
                {
                    if (Term[TermStartChar] >= '0' & Term[TermStartChar] <= '9' | Term[TermStartChar] == DecSep[0] | Term[TermStartChar] == 'E' | Term[TermStartChar] == 'M')
                    {
                        RightVal = RightVal + Term[TermStartChar].ToString();
                    }
                    else if (Term[TermStartChar] == '+' | Term[TermStartChar] == '-' | Term[TermStartChar] == '*' | Term[TermStartChar] == '/')
                    {
                        if (TermStartChar == Term.IndexOf("-") + 1 & Term[TermStartChar] == '-')
                        {
                            RightVal = RightVal + Term[TermStartChar].ToString();
                        }
                        else
                        {
                            break;
                        }
                    }
                    else
                    {
                        throw (new ArgumentException("Invalid Formula String!"));
                    }

                    TermStartChar++;
                }
                RightVal = RightVal.Replace("EM", "E-");

                // The sign set aside earlier belongs to the left operand, so it is put back on
                // both the operand and the term; TermStartChar moves one place to stay on the same
                // character.
                if (NegExist)
                {
                    LeftVal = "-" + LeftVal;
                    Term = "-" + Term;
                    TermStartChar++;
                    NegExist = false;
                }

                Result = (double.Parse(LeftVal) - double.Parse(RightVal));

                // The first subtraction's left operand starts the term, so the term goes on after
                // its right operand.
                Term = (Result.ToString() + Term.Substring(TermStartChar)).Replace("EM", "E-");

                // A minus at position 0 is the sign of the result, as in "-10-5" after "10-20-5".
                // It is taken off like the one at the start, so the next subtraction has its left
                // operand.
                if (Term[0] == '-')
                {
                    NegExist = true;
                    Term = Term.Remove(0, 1);
                }
            }

            // Reached when the term had a leading minus and no subtraction, as in "-4", or when
            // the last subtraction gave a negative result, so the sign is put back before parsing.
            if (NegExist)
            {
                Term = "-" + Term;
            }

            // All operators have been consumed, so what remains is read as one number with the
            // current culture; any leftover text makes double.Parse throw.
            return (double.Parse(Term));
        }

        /// <summary>
        /// Returns the index of the first argument whose Value both starts and ends with '%', or -1
        /// when there is none. From that index on, the argument list is read as pairs of
        /// placeholder and replacement.
        /// </summary>
        private static int FindFirstIndexOfPlaceHolders(IFunctionArgument[] a_args)
        {
            return System.Array.FindIndex(a_args, delegate(IFunctionArgument arg) 
            { return arg.Value.StartsWith("%") && arg.Value.EndsWith("%"); });
        }

        /// <summary>
        /// Replaces every occurrence of oldValue inside every cell, column by column and row by
        /// row, changing the passed table itself; the return value is that same table.
        /// </summary>
        private static CTurboDataTable ReplaceTableItem(CTurboDataTable table, string oldValue, string newValue)
        {
            foreach(string col in table.columns)
            {
                for (int row = 0; row < table.rowCount; row++)
                {
                    string item = table.getItem(col, row);
                    if(item.Contains(oldValue))
                    {
                        table.setItem(col, row, table.getItem(col, row).Replace(oldValue, newValue));
                    }
                }
            }
            return table;        
        }

        /// <summary>
        /// Expects a_args[0] to name a table in the data model, a_args[1] the new unit code,
        /// a_args[2] the previous unit code, then the values to convert, optionally followed by
        /// placeholder pairs. Converted values are written into each argument's DoubleValue and
        /// a_args[2] is set to the new code, so afterwards the arguments state that they are in the
        /// new unit. Returns false when the model file or table is missing or any step throws; a
        /// thrown exception's message is shown through a_env.
        /// </summary>
        public static bool DoUnitConversion(IFunctionArgument[] a_args, IAppEnvironment a_env)
        {
            try
            {
                CTurboDataSet DMod = new CTurboDataSet();

                // The model is looked up under the application path first, then one directory
                // above it.
                string PathName = a_env.AppPath + "\\XMLData\\DTMDataModel.xml";

                if (System.IO.File.Exists(PathName))
                {
                    DMod.readXml(PathName);
                }
                else
                {
                    // check in parent directory
                    PathName = a_env.AppPath + "\\..\\XMLData\\DTMDataModel.xml";
                    if (System.IO.File.Exists(PathName))
                    {
                        DMod.readXml(PathName);
                    }
                    else
                    {
                        a_env.ShowMessage("DataModel.xml not found!", "Error in Function JALDETO.Conversion.CUnitConversion.DoUnitConversion", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                        return false;
                    }
                }

                // A null table ends the call with false and no message.
                CTurboDataTable UnitTable = DMod.getTable(a_args[0].Value);
                if (UnitTable == null)
                {
                    return false;
                }

                int placeholderIndex = FindFirstIndexOfPlaceHolders(a_args);
                if (placeholderIndex >= 0)
                {
                    // Steps of two: a_args[i] is the text to find and a_args[i + 1] its
                    // replacement, applied in order to the table loaded by this call. An odd count
                    // leaves a_args[i + 1] out of range, which lands in the catch below.
                    for (int i = placeholderIndex; i < a_args.Length; i += 2)
                    {
                        UnitTable = ReplaceTableItem(UnitTable, a_args[i].Value, a_args[i + 1].Value);
                    }
                }
				
                // Values are converted only when both units have the same UnitClass; otherwise
                // they stay unchanged, but a_args[2] still receives the new code and true is
                // returned either way.
                if (GetUnitClass(UnitTable, a_args[1].Value) == GetUnitClass(UnitTable, a_args[2].Value))
                {
                    for (int i = 3; i < a_args.Length; i++)
                    {
                        // Placeholder arguments are not values, so conversion stops where they
                        // begin.
                        if (placeholderIndex >= 0 && i >= placeholderIndex) { break; }
                        // A value whose text contains INF, in any letter case, is left as it is.
                        if (a_args[i].Value.ToUpper().IndexOf("INF") == -1)
                        {
                            // a_args[1] goes in as the new unit and a_args[2] as the previous one,
                            // matching GetNewUnitValue's parameter order.
                            a_args[i].DoubleValue = GetNewUnitValue(a_args[i], a_args[1].Value, a_args[2].Value, UnitTable);
                        }
                    }
                    a_args[2].Value = a_args[1].Value;
                    return (true);
                }
                else
                {
                    a_args[2].Value = a_args[1].Value;
                    return (true);
                }

            }
            catch (Exception e)
            {
                a_env.ShowMessage(e.Message, e.Source, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                return false;
            }
        }

        /// <summary>
        /// Builds a shorter argument list holding the first three arguments, every value that is
        /// not sourced locally or is flagged Remote, and all placeholder arguments, then runs
        /// DoUnitConversion on it. The list holds the same argument objects, so conversions and the
        /// new unit code reach the caller's a_args. The result of DoUnitConversion is not used and
        /// this method returns true.
        /// </summary>
        public static bool DoUnitConversionAfterUpload(IFunctionArgument[] a_args, IAppEnvironment a_env)
        {
            IFunctionArgument[] newargs = new IFunctionArgument[3];

            for (int i = 0; i < 3; i++)
            {
                newargs[i] = (a_args[i]);
            }

            int placeholderIndex = FindFirstIndexOfPlaceHolders(a_args);
            // Each kept argument grows the array by one. Arguments before the placeholders that
            // are local and lack the Remote flag are dropped and keep their values.
            for (int i = 3; i < a_args.Length; i++)
            {
                if (placeholderIndex >= 0 && i >= placeholderIndex)
                {
                    System.Array.Resize(ref newargs, newargs.Length + 1);
                    newargs[newargs.Length - 1] = (a_args[i]);
                }
                else if (a_args[i].DataSource != TDataSource.Local)
                {
                    System.Array.Resize(ref newargs, newargs.Length + 1);
                    newargs[newargs.Length - 1] = (a_args[i]);
                }
                else
                {
                    if ((IkaParameterFlags.Remote & a_args[i].ParameterFlags) == IkaParameterFlags.Remote)
                    {
                        System.Array.Resize(ref newargs, newargs.Length + 1);
                        newargs[newargs.Length - 1] = (a_args[i]);
                    }
                }
            }

            // With only the three leading arguments nothing is converted, but the unit code is
            // still updated. Placeholders alone also count here, so DoUnitConversion then runs
            // with no values and just updates the code.
            if (newargs.Length > 3)
            {
                DoUnitConversion(newargs, a_env);
            }
            else
            {
                a_args[2].Value = a_args[1].Value; //Set to new unit even if no values exist
            }

            return true;
        }
        
        /// <summary>
        /// Returns true when the formula uses only digits, the four operators, ',' and '.',
        /// brackets and 'E', and its brackets pair up properly. Spaces count as invalid characters.
        /// </summary>
        private static bool FormulaConsistent(string a_formula)
        {
            string TestString;
            char aChar;
            TestString = a_formula;
            int i;

            for (i = 0; i < a_formula.Length; i++)
            {
                aChar = a_formula[i];

                if (aChar < '0' | aChar > '9')
                {
                    if (aChar != '+' & aChar != '-' & aChar != '*' & aChar != '/' & aChar != ',' & aChar != '.' & aChar != '(' & aChar != ')' & aChar != 'E')
                    { return (false); }
                }
            }

            // Each pass removes the first ')' and the last '(' before it; a ')' with no '(' before
            // it fails. Once either kind runs out, any leftover bracket fails: "(1+(2)" loses the
            // pair around 2, becomes "(1+2" and fails on the remaining '('.
            while (!(TestString.IndexOf("(") == -1) & !(TestString.IndexOf(")") == -1))
            {
                int indexofleft = -1;
                int indexofright = -1;
                //Search left brakets
                for (int j = 0; TestString.Length >= j; j++)
                {
                    if (j == TestString.Length) { return (false); }
                    aChar = TestString[j];
                    if (aChar == '(') { indexofleft = j; };
                    if (aChar == ')')
                    {
                        indexofright = j;
                        if (indexofleft == -1) { return (false); }
                        // Removing the '(' first shifts the ')' one place left, hence indexofright
                        // - 1.
                        TestString = TestString.Remove(indexofleft, 1).Remove(indexofright - 1, 1);
                        break;
                    }
                }
            }

            if (!(TestString.IndexOf("(") == -1)) { return (false); }
            if (!(TestString.IndexOf(")") == -1)) { return (false); }
            return (true);
        }

        /// <summary>
        /// Builds a FromBase formula that multiplies by the factor in a_args[0]; with factor 1000,
        /// a base value of 0.005 gives 5, undoing GetToBaseFormula. The factor text is inserted
        /// unchanged, so it must pass FormulaConsistent when the formula is evaluated.
        /// </summary>
        public static string GetFromBaseFormula(IFunctionArgument[] a_args, IAppEnvironment a_env)
        {
            return ("BASE*" + a_args[0].Value);
        }

        /// <summary>
        /// Converts in two steps through the base unit: the previous unit's ToBase formula, then
        /// the new unit's FromBase formula, each row found by matching the unit code in the Value
        /// column. With ToBase "VALUE*(1/1000)" and FromBase "BASE*100", a value of 2500 becomes
        /// 2.5 and then 250.
        /// </summary>
        private static double GetNewUnitValue(IFunctionArgument a_Param, string a_NewUnitCode, string a_PreviousUnitCode, CTurboDataTable a_UnitTable)
        {
            int row = a_UnitTable.findRowIndex(a_UnitTable.indexOfColumn("Value"), a_PreviousUnitCode);
            double BaseVal = CalculateFormula(a_Param.DoubleValue, a_UnitTable.getItem("ToBase", row));

            row = a_UnitTable.findRowIndex(a_UnitTable.indexOfColumn("Value"), a_NewUnitCode);
            return (CalculateFormula(BaseVal, a_UnitTable.getItem("FromBase", row)));
        }

        /// <summary>
        /// Builds a ToBase formula that divides by the factor in a_args[0] as a multiplication by
        /// its reciprocal; with factor 1000, 5 becomes 5*(1/1000), which is 0.005.
        /// </summary>
        public static string GetToBaseFormula(IFunctionArgument[] a_args, IAppEnvironment a_env)
        {
            return ("VALUE*(1/" + a_args[0].Value + ")");
        }

        /// <summary>
        /// Reads the UnitClass cell of the row whose Value column equals the unit code.
        /// </summary>
        private static string GetUnitClass(CTurboDataTable a_UnitTable, string a_UnitCode)
        {
            int row = a_UnitTable.findRowIndex(a_UnitTable.indexOfColumn("Value"), a_UnitCode);
            return a_UnitTable.getItem("UnitClass", row);
        }

        /// <summary>
        /// Returns a comma-separated list of the Value column of every row whose UnitClass equals
        /// any argument's value, in argument order and then row order, so a class named twice lists
        /// its units twice. The loop starts at index 0, so a_args[0], which names the table, is
        /// also compared as a class. Returns an empty string when nothing matches, when the model
        /// file is missing, or after an exception has been shown through a_env.
        /// </summary>
        public static string GetUnitList(IFunctionArgument[] a_args, IAppEnvironment a_env)
        {
            try
            {
                string ReturnString = string.Empty;

                string PathName = a_env.AppPath + "\\XMLData\\DTMDataModel.xml";
                CTurboDataSet DMod = new CTurboDataSet();
                if (System.IO.File.Exists(PathName))
                {
                    DMod.readXml(PathName);
                }
                else
                {
                    // check in parent directory
                    PathName = a_env.AppPath + "\\..\\XMLData\\DTMDataModel.xml";
                    if (System.IO.File.Exists(PathName))
                    {
                        DMod.readXml(PathName);
                    }
                    else
                    {
                        a_env.ShowMessage("DataModel.xml not found!", "Error in Function JALDETO.Conversion.CUnitConversion.DoUnitConversion", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                        return string.Empty;
                    }
                }

                CTurboDataTable UnitTable = DMod.getTable(a_args[0].Value);

                for (int i = 0; i < a_args.Length; i++)
                {
                    for (int j = 0; j < UnitTable.getRowCount(); j++)
                    {
                        if (UnitTable.getItem("UnitClass", j) == a_args[i].Value)
                        {
                            ReturnString = ReturnString + UnitTable.getItem("Value", j) + ",";
                        }
                    }
                }

                if (!(ReturnString == string.Empty))
                {
                    // Drops the trailing comma, so "m,km," becomes "m,km".
                    ReturnString = ReturnString.Remove((ReturnString.LastIndexOf(",")), 1);
                }

                return ReturnString;

            }
            catch (Exception e)
            {
                a_env.ShowMessage(e.Message, e.Source, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                return string.Empty;
            }
        }
        
    }
}
