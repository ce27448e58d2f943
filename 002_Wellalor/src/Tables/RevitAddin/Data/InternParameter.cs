/*
 * Wraps a Revit built-in parameter as an ElementParameter, adding its BuiltInParameter id to the
 * base class's equality, text form, cloning, source choice and value type. Instances are built
 * through Create, which sets the name from Revit's label plus the type, source and required flag;
 * GetParameter then reads that built-in parameter off a given element.
 */
using System;
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.My.Resources;
using Wellalor.Tables.RevitAddin.Utils;

namespace Wellalor.Tables.RevitAddin.Data
{
    public class InternParameter : ElementParameter
    {
       
        private BuiltInParameter _BuiltinParameter;

        public BuiltInParameter BuiltinParameter
        {
            get
            {
                return _BuiltinParameter;
            }
            set
            {
                _BuiltinParameter = value;
            }
        }

        public override bool Equals(object obj)
        {
            // The cast runs only after base.Equals succeeds, and then the built-in ids must also
            // match.
            if (base.Equals(obj))
                return ((InternParameter)obj).BuiltinParameter == BuiltinParameter;
            return false;
        }

        public override string ToString()
        {
            // The enum name is appended straight after the base text, with no separator.
            return base.ToString() + BuiltinParameter.ToString();
        }

        public override object Clone()
        {
            var clone = (InternParameter)base.Clone();
            // The base clone does not carry the built-in id, so it is copied here.
            clone.BuiltinParameter = BuiltinParameter;
            return clone;
        }

        public override AttributeSource SourceToUse()
        {
            AttributeSource sourceToUse;
            // This one built-in id, given as a raw number, is always read from the project rather
            // than from the base class's choice.
            if (BuiltinParameter == (BuiltInParameter)(-1002050))
                sourceToUse = AttributeSource.Project;
            else
                sourceToUse = base.SourceToUse();
            return sourceToUse;
        }

        public override string GetAttributeClass()
        {
            return Resources.Text_BuiltinParameter;
        }
        public override Parameter GetParameter(Element element)
        {
            return element.get_Parameter(BuiltinParameter);
        }
        public override Type GetAttributeType()
        {
            Type getAttributeTypeRet = default;
            // The string list is checked first, so an id in both lists resolves to string.
            if (Constants.ShowValueStringBuiltinParameters.Contains(BuiltinParameter))
                getAttributeTypeRet = typeof(string);
            else if (Constants.ColorBuiltinParameters.Contains(BuiltinParameter))
                getAttributeTypeRet = typeof(System.Drawing.Color);
            else
                getAttributeTypeRet = base.GetAttributeType();
            return getAttributeTypeRet;
        }
        /// <summary>
        /// By default the parameter is read per instance and is not required.
        /// </summary>
        public static InternParameter Create(BuiltInParameter builtinparam, MParameterType paramType, AttributeSource source = AttributeSource.Instance, bool obligatory = false)
        {
            InternParameter internParam = new InternParameter();
            internParam.BuiltinParameter = builtinparam;
            try
            {
                // If Revit cannot give a label, the exception is swallowed and Name keeps whatever
                // value it had.
                internParam.Name = LabelUtils.GetLabelFor(builtinparam);
            }
            catch (System.Exception)
            {
            }

            internParam.ParameterType = paramType;
            internParam.Source = source;
            internParam.IsRequired = obligatory;
            return internParam;
        }
    }
}
