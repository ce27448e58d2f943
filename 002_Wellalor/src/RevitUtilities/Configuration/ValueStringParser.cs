/*
 * Expands a template string in two passes. First it collects every [type:param] token, resolves
 * CONFIG through AppSettings, PROJECT through a project-information parameter and DATE from the
 * current time, and runs each resolved value through Eval again so values may contain tokens or
 * functions. Then it evaluates {NAME(args)} functions from the innermost outwards with
 * FunctionExpression, quoting inner results so they stay one argument. Any failure surfaces as
 * ConfigurationErrorsException naming the input, with the cause inside.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;

using Autodesk.Revit.DB;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

#endregion

namespace Wellalor.RevitUtilities.Configuration
{
    // ****************************************************************************************
    // Refactored code for reuse
    // Can be referenced in other assemblies to obtain various values from Revit documents, date, functions
    // using tokens enclosed in "[]"  like "[config:key]", "[project:projectParam]", "[date:format]"
    // and functions enclosed in "{}"
    // ****************************************************************************************

    public class ValueStringParser
    {

        #region Constants

        /// <summary>
        /// Message texts; the {0} placeholders receive a token's full text or the whole input.
        /// </summary>
        public const string Error_InvalidInput = "Invalid format";
        public const string Error_InvalidToken = "{0}: invalid token";
        public const string Error_ParseValueString = "{0} couldn't be analyzed";
        public const string Error_Function = "Function couldn't be evaluated";

        // for config files
        public const char cPathConfigSeparator = ':';
        public const string FileConfigEmpty = "EMPTY";
        #endregion

        #region Eval
        /// <summary>
        /// document is read only by PROJECT tokens, including those reached through nested values.
        /// Empty input has no tokens or functions and comes back unchanged; null input fails in
        /// string.Copy and is wrapped like any other error.
        /// </summary>
        public static string Eval(string strinput, Document document)
        {

            try
            {

                var sResult = string.Copy(strinput);
                var chars = strinput.ToCharArray();


                // First, get tokens

                var sToken = string.Empty;
                // Tokens can't nest: a '[' inside a token, a ']' outside one, or a token still
                // open at the end all throw Error_InvalidInput.
                var bTokenFound = false;
                var tokenList = new List<VariableToken>();

                var iMax = chars.Length - 1;
                for (var i = 0; i <= iMax; i += 1)
                {

                    var ch = chars[i];
                    switch (ch)
                    {

                        case '[': 
                            {

                                if (!bTokenFound)
                                {

                                    bTokenFound = true;
                                    sToken = Conversions.ToString(ch);

                                }
                                else
                                {

                                    throw new System.Configuration.ConfigurationErrorsException(Error_InvalidInput);
                                }
                                break;
                            }
                        case ']': 

                            {

                                if (bTokenFound)
                                {

                                    bTokenFound = false;
                                    sToken += Conversions.ToString(ch);
                                    tokenList.Add(new VariableToken(sToken));
                                }
                                else
                                {

                                    throw new System.Configuration.ConfigurationErrorsException(Error_InvalidInput);
                                }
                                break;
                            }

                        default:
                            {

                                if (bTokenFound)
                                { // build token
                                    sToken += Conversions.ToString(ch);
                                }

                                break;
                            }
                    }

                    // Checked on the last character, so e.g. a[config:x fails.
                    if ((i == chars.Length - 1))
                    {

                        if (bTokenFound)
                        {

                            throw new System.Configuration.ConfigurationErrorsException(Error_InvalidInput);
                        }
                    }
                }

                foreach (var token in tokenList)
                {

                    try
                    {

                        var sValue = string.Empty;
                        switch ((VariableToken.TokenType)token.Type)
                        {

                            case VariableToken.TokenType.CONFIG:
                                {
                                    sValue = AppSettings.GetConfigValue(token.Param);
                                    break;
                                }

                            case VariableToken.TokenType.PROJECT:
                                {
                                    sValue = document.ProjectInformation.LookupParameter(token.Param).AsString();
                                    break;
                                }

                            case VariableToken.TokenType.DATE:
                                {

                                    // Maps the letters J, T, Y and D to y and d, so
                                    // [date:JJJJ-MM-TT] formats as yyyy-MM-dd; other letters such
                                    // as MM pass through.
                                    var sFormat = token.Format.Replace("J", "y").Replace("T", "d").Replace("Y", "y").Replace("D", "d");
                                    var sDate = DateAndTime.Now;
                                    sValue = sDate.ToString(sFormat);

                                    break;
                                }
                        }

                        // A value that is null or empty skips the nested pass, and the token is
                        // then removed from the text.
                        if (!string.IsNullOrEmpty(sValue))
                        { // evaluate value to support nested parameters

                            // Nested evaluation lets a value hold its own tokens or functions.
                            sValue = Eval(sValue, document);
                        }

                        // Replace swaps every occurrence, so a token repeated in the input takes
                        // the value of its first resolution.
                        sResult = sResult.Replace(token.FullText, sValue);
                    }
                    catch (Exception ex)
                    {

                        // The message keeps the text of the token that failed.
                        throw new ConfigurationErrorsException(string.Format(Error_InvalidToken, token.FullText), ex);
                    }
                }

                // Second: Get Functions

                try
                {

                    var sInput = sResult;

                    // Holds positions of open '{' characters; each '}' closes the most recent one,
                    // so inner functions are evaluated first. E.g. {LEFT({RIGHT(abcdef,4)},2)}:
                    // RIGHT gives cdef, which is inserted as "cdef" because an outer function is
                    // still open, and then LEFT("cdef",2) gives cd.
                    var functionStack = new Stack<int>();

                    for ( var j = 0 ; j < sInput.Length ; j++ ) {

                        if ( sInput[j].ToString().CompareTo("{") == 0 ) {

                            functionStack.Push( j );

                        } else if ( sInput[j].ToString().CompareTo("}") == 0 ) {

                            if ( functionStack.Count > 0 ) {

                                var iFuncStart = functionStack.Pop();
                                var sFuncValue = FunctionExpression.CreateFunction( sInput.Substring( iFuncStart + 1, j - iFuncStart - 1 ) ).Eval();
                                if ( functionStack.Count > 0 )
                                {
                                    // The quotes make CreateFunction treat the inner result as one
                                    // argument even if it contains commas, and the quote skip
                                    // below keeps braces inside it from being read as functions.
                                    sFuncValue = "\"" + sFuncValue + "\"";
                                }

                                sInput = sInput.Remove( iFuncStart, j - iFuncStart + 1 ).Insert( iFuncStart, sFuncValue );
                                // Scanning resumes right after the inserted value.
                                j = iFuncStart + sFuncValue.Length - 1;

                            } else {

                                // An unmatched '}' stays in the text, and an unclosed '{' is never
                                // evaluated.
                                continue;
                            }

                        } else if ( sInput[j].ToString().CompareTo( "\"" ) == 0 ) {

                            int iNextQuote;
                            // Text between a double quote and the next one is skipped, so braces
                            // there are not evaluated; a lone quote is ignored.
                            if ( ( iNextQuote = sInput.IndexOf( "\"", j + 1 ) )>= 0 ) {

                                j = iNextQuote;

                            } else {

                                continue;
                            }
                        }
                    }

                    sResult = sInput;
                }
                catch (Exception ex)
                {

                    throw new ConfigurationErrorsException(Error_Function, ex);
                }

                return sResult;
            }
            catch (Exception ex)
            {

                throw new ConfigurationErrorsException(string.Format(Error_ParseValueString, strinput), ex);
                
            }
        }

        #endregion

        #region Nested Types

        /// <summary>
        /// Parses one bracketed token, e.g. [project:Number:fmt] into type PROJECT, Param Number
        /// and Format fmt.
        /// </summary>
        private class VariableToken
        {

            private TokenType _type;
            private string _param;
            private string _fullText;
            private string _format;

            public enum TokenType
            {

                CONFIG,
                PROJECT,
                DATE
            }

            public TokenType Type
            {
                get
                {
                    return _type;
                }
            }

            public string Param
            {
                get
                {
                    return _param;
                }
            }

            public string Format
            {
                get
                {
                    return _format;
                }
            }

            public string FullText
            {
                get
                {
                    return _fullText;
                }
            }

            /// <summary>
            ///   Creates a new instance of a variable token
            /// </summary>
            /// <param name="strToken"></param>
            public VariableToken(string strToken)
            {

                _fullText = string.Copy(strToken);
                strToken = strToken.Trim('[', ']');
                var parts = strToken.Split(':');

                // The type prefix is case-insensitive. DATE needs exactly two colon-separated
                // parts, so a format with a colon such as HH:mm is rejected; CONFIG and PROJECT
                // need two or three.
                if (! Enum.TryParse(parts[0].ToUpperInvariant(), out _type))
                {
                    throw new ApplicationException(String.Format("Invalid token: {0}",strToken));
                }

                switch ((TokenType)_type)
                {

                    case TokenType.DATE:
                        {

                            if (parts.Count() == 2)
                            {
                                _format = parts[1];
                            }
                            break;
                        }

                    default: { 
                            if (parts.Count() > 1 && parts.Count() < 4)
                            {
                                _param = parts[1];
                                if (parts.Count() == 3)
                                {
                                    _format = parts[2];
                                }
                            }
                            break;
                        }
                }

                // A token with neither Param nor Format, such as [config] or [date], throws
                // ApplicationException, so Eval never sees a DATE token without a format.
                if (string.IsNullOrEmpty(_param) & string.IsNullOrEmpty(_format))
                {

                    throw new ApplicationException(string.Format("Invalid format: {0}", strToken));
                }

            }
        }
        #endregion
    }
}
