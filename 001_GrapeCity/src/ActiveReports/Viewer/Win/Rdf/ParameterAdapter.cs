/*
 * Adapts a section-report parameter to the viewer's IReportParameter model for Boolean, String and
 * DateTime types. The constructor parses the parameter's DefaultValue text into a typed value and
 * notes how that text was formatted. The Value setter converts input to the parameter's type and
 * writes it back in the same format. A failed conversion stores the raw input and reports the
 * error through State and ExtendedInfo. It is single-valued, non-nullable and has no lists of
 * available or dependent values.
 */
namespace GrapeCity.ActiveReports.Viewer.Win.Rdf
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq.Expressions;
    using Param = GrapeCity.ActiveReports.SectionReportModel.Parameter;
    using GrapeCity.Viewer.Common.Model;

    internal sealed class ParameterAdapter : ActiveModel, IReportParameter
    {
        private readonly Param _param;
        private object _value;
        private ErrorState _state;
        private string _extendedInfo;
        private readonly ReportParameterType _type;
        /// <summary>
        /// True when the default was written as "0" or "1"; ConvertValue then writes booleans as
        /// digits instead of words.
        /// </summary>
        private readonly bool _useNumForBool;
        /// <summary>
        /// Quote character taken from the default string, if it had one. It wraps every value
        /// written back, and is empty when there was no quote.
        /// </summary>
        private readonly string _strQuoteChar;

        public ParameterAdapter(Param param)
        {
            if (param == null)
                throw new ArgumentNullException("param");
            _param = param;
            _state = ErrorState.Ok;
            _extendedInfo = "";
            _value = null;
            var strVal = _param.DefaultValue;
            var hasVal = !string.IsNullOrEmpty(strVal);
            switch (_param.Type)
            {
                case Param.DataType.Boolean:
                    _type = ReportParameterType.Bool;
                    _value = false;
                    if (hasVal)
                    {
                        _useNumForBool = (strVal == "0" || strVal == "1");
                        // Only "1" or text starting with t or T counts as true. Example: "True"
                        // gives true, "0" gives false, and "yes" gives false. Text like "yes" also
                        // leaves _useNumForBool false, so values are written back as "true" or
                        // "false".
                        _value = (strVal == "1" || strVal.ToLowerInvariant()[0] == 't');
                    }
                    break;
                case Param.DataType.String:
                    _type = ReportParameterType.String;
                    _strQuoteChar = string.Empty;
                    _value = string.Empty;
                    if (hasVal)
                    {
                        var parsedValue = strVal.Trim();
                        // Example: the default text  'abc'  trims to 'abc', so _strQuoteChar
                        // becomes ' and the value becomes abc. The closing quote is removed
                        // whether it is ' or ", and it does not have to match the opening one.
                        if (parsedValue.StartsWith("\"") || parsedValue.StartsWith("'"))
                        {
                            _strQuoteChar = parsedValue.Substring(0, 1);
                            parsedValue = parsedValue.Substring(1);
                            if (parsedValue.EndsWith("\"") || parsedValue.EndsWith("'"))
                                parsedValue = parsedValue.Substring(0, parsedValue.Length - 1);
                        }
                        _value = parsedValue;
                    }
                    break;
                case Param.DataType.DateTime:
                    _type = ReportParameterType.DateTime;
                    // A missing default or one that fails DateTime.Parse leaves the current time
                    // as the value.
                    _value = DateTime.Now;
                    if (hasVal)
                    {
                        try
                        {
                            _value = DateTime.Parse(strVal);
                        }
                        catch { }
                    }
                    if (string.IsNullOrEmpty(_param.Value)) // NOTE: otherwise observable property-change notification would not be raised
                        _param.Value = ConvertValue(_value);
                    break;
                default:
                    // Parameter types other than these three are rejected with
                    // InvalidEnumArgumentException.
                    throw new InvalidEnumArgumentException();
            }
        }

        #region IReportParameter implementation
        public ReportParameterType ParameterType { get { return _type; } }

        /// <summary>
        /// Falls back to Key when Prompt is null or empty, and to an empty string when both are
        /// null.
        /// </summary>
        public string Prompt { get { return !string.IsNullOrEmpty(_param.Prompt) ? _param.Prompt : (_param.Key ?? string.Empty); } }

        public string Name { get { return _param.Key; } }

        public bool Nullable { get { return false; } }

        public bool MultiLine { get { return false; } }

        public bool MultiValue { get { return false; } }

        public bool AllowEmpty { get { return true; } }

        public object Value
        {
            get
            {
                return _value;
            }
            set
            {
                // On success the typed value is stored and the native parameter's string is
                // updated in the format detected from the default.
                try
                {
                    // NOTE: set new value in the backing field and raise change notification
                    SetProperty(() => Value, ref _value, Validate(value));
                    _param.Value = ConvertValue(_value);
                    State = ErrorState.Ok;
                    ExtendedInfo = string.Empty;
                }
                catch (Exception ex)
                {
                    // NOTE: this will raise notification about attempting to update Value with invalid value
                    SetProperty(() => Value, ref _value, value);
                    // Here the native parameter keeps its previous string, and Value now holds the
                    // unconverted input. Example: "maybe" for a Bool parameter fails in
                    // Convert.ToBoolean, and its message becomes ExtendedInfo.
                    State = ErrorState.ValidationFailed;
                    ExtendedInfo = ex.Message;
                }
            }
        }

        /// <summary>
        /// Converts with System.Convert in the current culture. A value that cannot be converted
        /// throws, which sends the Value setter into its error branch.
        /// </summary>
        private object Validate(object value)
        {
            switch (_type)
            {
                case ReportParameterType.Bool:
                    return Convert.ToBoolean(value);
                case ReportParameterType.String:
                    return Convert.ToString(value);
                case ReportParameterType.DateTime:
                    return Convert.ToDateTime(value);
                default:
                    throw new InvalidEnumArgumentException();
            }
        }

        private static readonly IList<IReportParameterValue> __valuesStub = new List<IReportParameterValue>().AsReadOnly();
        public IList<IReportParameterValue> AvailableValues { get { return __availValuesStub; } }

        public IList<IReportParameterValue> Values { get { return __valuesStub; } }

        private static readonly IList<IReportParameterValue> __availValuesStub = new List<IReportParameterValue>().AsReadOnly();

        public ErrorState State
        {
            get { return _state; }
            private set { SetProperty(() => State, ref _state, value); }
        }

        private static readonly IList<IReportParameter> __dependentParametersStub = new List<IReportParameter>().AsReadOnly();
        public IList<IReportParameter> DependantParameters { get { return __dependentParametersStub; } }

        public string ExtendedInfo
        {
            get { return _extendedInfo; }
            private set { SetProperty(() => ExtendedInfo, ref _extendedInfo, value); }
        }
        #endregion

        /// <summary>
        /// Formats a typed value as the native string parameter. Bool uses "1"/"0" or
        /// "true"/"false", String adds the detected quote on both sides, and DateTime uses the
        /// culture-dependent ToString.
        /// </summary>
        private string ConvertValue(object value)
        {
            switch (_type)
            {
                case ReportParameterType.Bool:
                    var strVal = (bool)value;
                    if (!_useNumForBool) // NOTE: use textual representation
                        return strVal ? "true" : "false";
                    return strVal ? "1" : "0";
                case ReportParameterType.String:
                    // A null string is written as two quote characters around nothing, or as an
                    // empty string when there is no quote.
                    var strValue = ((string)value ?? string.Empty);
                    return _strQuoteChar + strValue + _strQuoteChar;
                case ReportParameterType.DateTime:
                    return ((DateTime)value).ToString();
                default:
                    throw new InvalidEnumArgumentException();
            }
        }
    }
}
