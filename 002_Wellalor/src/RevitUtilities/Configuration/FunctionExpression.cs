/*
 * Parses a function call written as text, such as LEFT('abc', 2), into a name and a list of
 * argument strings, and evaluates it as one of four string operations. CreateFunction must build
 * the instance, since the constructor is private, and Eval then reads the arguments it stored;
 * ValueStringParser calls the two in turn for each brace pair. Any parsing or evaluation error is
 * reported as InvalidExpressionException carrying the original text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Microsoft.VisualBasic.CompilerServices;


namespace Wellalor.RevitUtilities.Configuration
{
   

    public class FunctionExpression
    {
        private string _name;
        private List<object> _arguments;
        private string _expression;

        /// <summary>
        ///  Evaluates and executes the function in the expression.
        /// </summary>
        /// <returns>The result of the function evaluation.</returns>
        public string Eval()

        {

            // The first argument is the text. LEFT and RIGHT keep n characters from that end and
            // leave shorter text unchanged; FIXLEN pads to length n on side L or R with the fourth
            // argument as fill, any other side letter leaving the text as is; MID takes a 1-based
            // start and optional length, e.g. MID(abcdef, 2, 3) gives spi 1 and bcd. Unknown
            // names, missing arguments and bad numbers all end in InvalidExpressionException.
            try
            {

                var object_value = _arguments[0].ToString();
                var function_name = _name.ToUpper();

                if (function_name.CompareTo("LEFT") == 0)
                {

                    if (int.Parse(_arguments[1].ToString()) < object_value.Length)
                    {

                        object_value = object_value.Substring(0, int.Parse(_arguments[1].ToString()));
                    }
                }
                else if (function_name.CompareTo("RIGHT") == 0)
                {

                    var end_point = int.Parse(_arguments[1].ToString());
                    if (end_point < object_value.Length)
                    {

                        object_value = object_value.Substring(_arguments[0].ToString().Length - end_point, end_point);
                    }
                }
                else if (function_name.CompareTo("FIXLEN") == 0)
                {

                    if (_arguments[2].ToString().ToUpper().CompareTo("L") == 0)
                    {

                        object_value = object_value.PadLeft(Conversions.ToInteger(_arguments[1]), Conversions.ToChar(_arguments[3]));
                    }
                    else if (_arguments[2].ToString().ToUpper().CompareTo("R") == 0)
                    {

                        object_value = object_value.PadRight(Conversions.ToInteger(_arguments[1]), Conversions.ToChar(_arguments[3]));
                    }
                }
                else if (function_name.CompareTo("MID") == 0)
                {

                    // Converts the 1-based start to a 0-based index; a length reaching past the
                    // end keeps the rest of the text.
                    var spi = int.Parse(_arguments[1].ToString()) - 1;
                    if (_arguments.Count == 2)
                    {

                        object_value = object_value.Substring(spi);
                    }
                    else
                    {

                        var ifrom = int.Parse(_arguments[2].ToString());
                        if (ifrom < object_value.Length - spi)
                        {

                            object_value = object_value.Substring(spi, ifrom);
                        }
                        else
                        {

                            object_value = object_value.Substring(spi);
                        }

                    }

                }
                else
                {

                    throw new Exception();

                }
                return object_value;
            }
            catch (Exception)
            {

                throw new InvalidExpressionException(_expression);

            }
        }

        /// <summary>
        /// Private, so instances are built only through CreateFunction, which fills the fields Eval
        /// reads.
        /// </summary>
        private FunctionExpression()
        {

            _arguments = new List<object>();
        }

        /// <summary>
        /// The argument without the spaces around it. The first iKeep characters end with quoted
        /// text, whose own spaces stay; with iKeep 0 the whole argument is trimmed.
        /// </summary>
        private static string ArgumentText(string sArg, int iKeep)
        {
            return iKeep == 0 ? sArg.Trim() : sArg.Substring(0, iKeep) + sArg.Substring(iKeep).TrimEnd();
        }

        /// <summary>
        /// Creates a function from an expression.
        /// </summary>
        /// <param name="expression"></param>
        /// <returns></returns>
        public static FunctionExpression CreateFunction(string expression)
        {

            // The name is the trimmed text before the first '(' and the arguments are the text
            // after it with trailing ')' removed, split on commas outside quotes. E.g. LEFT( 'a,
            // b' , 2) gives name LEFT and the two arguments "a, b" and "2". Text without '('
            // throws and becomes InvalidExpressionException.
            try
            {

                var sFunc = new FunctionExpression();

                sFunc._name = expression.Substring(0, expression.IndexOf("(")).Trim();
                var sValue = expression.Substring(expression.IndexOf("(") + 1).TrimEnd(')');
                var sArg = string.Empty;
                var sLen = sValue.Length - 1;
                var iKeep = 0;
                for (var i = 0; i <= sLen; i += 1)
                {

                    // Text in single quotes, or in the double quotes around an inner function's
                    // result, is copied without its quotes, so commas inside don't split
                    // arguments: 'a,b', 2 gives a,b and 2. An unclosed quote is kept as a plain
                    // character.
                    if (sValue[i] == '\'' || sValue[i] == '"')
                    {

                        var iEndString = sValue.IndexOf(sValue[i], i + 1);
                        if (iEndString >= 0)
                        {

                            // Spaces before the opening quote are dropped; iKeep marks the end of
                            // the quoted text so ArgumentText later trims only what follows it.
                            sArg = sArg.TrimStart() + sValue.Substring(i + 1, iEndString - i - 1);
                            iKeep = sArg.Length;
                            i = iEndString;
                            continue;
                        }
                    }
                    else if (sValue[i].ToString().CompareTo(",") == 0)
                    {

                        sFunc._arguments.Add(ArgumentText(sArg, iKeep));
                        sArg = string.Empty;
                        iKeep = 0;
                        continue;
                    }

                    sArg += sValue[i];
                }

                // The text after the last comma is the final argument, so an empty list such as
                // LEFT() still yields one empty argument.
                sFunc._arguments.Add(ArgumentText(sArg, iKeep));

                sFunc._expression = expression;

                return sFunc;
            }
            catch (Exception)
            {

                throw new InvalidExpressionException(expression);

            }
        }
    }
}
