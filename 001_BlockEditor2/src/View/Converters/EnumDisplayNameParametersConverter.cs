/*
 * Turns bound values into display text. Values of the Speeds, AccelerationTimes, PressureTimes,
 * DecelerationTimes, DepressureTimes, Homings and TimeUints enums map through static tables to a
 * parameter key, and GetParamName matches that key against the manager's parameter configs to
 * build a label; other enums use their EnumDisplayNameAttribute label. An empty string shows the
 * unsupported-item text, and other values come back unchanged. The static tables are filled by the
 * constructor, so Convert depends on an instance having been created first.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Data;
using BlockEditor2.ViewModel;

namespace BlockEditor2.View.Converters;

public class EnumDisplayNameParametersConverter : IValueConverter
{
    /// <summary>
    /// Rebuilds the shared static tables on every construction, each time with the same contents.
    /// </summary>
    public EnumDisplayNameParametersConverter()
    {
        Create2Key();
    }

    // List to create Key
    private static Dictionary<int, int> enum2KeySpeeds;
    private static Dictionary<int, int> enum2KeyAccelerationTimes;
    private static Dictionary<int, int> enum2KeyDecelerationTimes;

    private static Dictionary<int, int> enum2KeyHomings;

    private static Dictionary<int, int> enum2KeyUints;

    /// <summary>
    /// Taken from the manager's singleton when the converter is constructed and searched by
    /// GetParamName.
    /// </summary>
    private List<Model.ParametersConfig> configs = Model.BlockEditorManager.Instance.ParametersConfigs;

    public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
    {
        if (value == null) return value;
        var tybeOfValue = value.GetType();
        if (tybeOfValue.IsEnum)
        {
            var retStr = string.Empty;
            // When an enum value has no table entry, TryGetValue leaves key at 0, which searches
            // for assort 0 number 0; with no such config the empty retStr is returned.
            int key;
            switch (tybeOfValue.Name)
            {
                case nameof(Speeds):
                    enum2KeySpeeds.TryGetValue((int)value, out key);
                    retStr = GetParamName(key, retStr);
                    break;

                case nameof(AccelerationTimes):
                case nameof(PressureTimes):
                    enum2KeyAccelerationTimes.TryGetValue((int)value, out key);
                    retStr = GetParamName(key, retStr);
                    break;

                case nameof(DecelerationTimes):
                case nameof(DepressureTimes):
                    enum2KeyDecelerationTimes.TryGetValue((int)value, out key);
                    retStr = GetParamName(key, retStr);
                    break;
                case nameof(Homings):
                    enum2KeyHomings.TryGetValue((int)value, out key);
                    retStr = GetParamName(key, retStr);
                    break;

                case nameof(TimeUints):
                    enum2KeyUints.TryGetValue((int)value, out key);
                    retStr = GetParamName(key, retStr);
                    break;

                default:

                    // A pressure-type compare target shows the unsupported text when the parameter
                    // set lacks entry (3, 39); otherwise it falls through to the attribute lookup.
                    if (value is CompareTargets compareTargetsValue)
                    {
                        var isPressureType = Model.Block.IsCompareTargetPressureType(compareTargetsValue);
                        var isContainingPressureParam = Model.BlockEditorManager.Instance.Params.ContainsParameter(3, 39);
                        if (isPressureType && !isContainingPressureParam)
                        {
                            return Properties.Resources.BlockItemNameUnsupported;
                        }
                    }
                    var valueStr = value.ToString();
                    // GetField finds nothing for a value that is not a single named member, such
                    // as an undefined number, so the attribute array is null and the raw value is
                    // returned.
                    var attribute = (Attributes.EnumDisplayNameAttribute[])(tybeOfValue?.GetField(valueStr)?.GetCustomAttributes(typeof(Attributes.EnumDisplayNameAttribute), false));
                    if (attribute == null || attribute.Length == 0)
                    {
                        return value;
                    }
                    retStr = Attributes.EnumDisplayNameAttribute.GetLabel((Enum)Enum.Parse(tybeOfValue, valueStr));
                    break;
            }

            return retStr;
        }
        else if (tybeOfValue == typeof(string))
        {
            if ((string)value != string.Empty)
            {
                return value;
            }
            else
            {
                return Properties.Resources.BlockItemNameUnsupported;
            }
        }
        else
            return value;
    }

    /// <summary>
    /// The Speeds, AccelerationTimes and DecelerationTimes tables map values 0 to 15, and the
    /// Homings and TimeUints tables map 0 to 3, onto consecutive keys; for example Speeds value 2
    /// maps to 15362.
    /// </summary>
    public void Create2Key()
    {
        enum2KeySpeeds = new Dictionary<int, int>()
        {
            { 0, 15360}, { 1, 15361}, { 2, 15362}, { 3, 15363},{ 4, 15364}, { 5, 15365}, { 6, 15366}, { 7, 15367},
            { 8, 15368}, { 9, 15369}, {10, 15370}, {11, 15371},{12, 15372}, {13, 15373}, {14, 15374}, {15, 15375},
        };
        enum2KeyAccelerationTimes = new Dictionary<int, int>()
        {
            { 0, 15376}, { 1, 15377}, { 2, 15378}, { 3, 15379},{ 4, 15380}, { 5, 15381}, { 6, 15382}, { 7, 15383},
            { 8, 15384}, { 9, 15385}, {10, 15386}, {11, 15387},{12, 15388}, {13, 15389}, {14, 15390}, {15, 15391},
        };
        enum2KeyDecelerationTimes = new Dictionary<int, int>()
        {
            { 0, 15392}, { 1, 15393}, { 2, 15394}, { 3, 15395},{ 4, 15396}, { 5, 15397}, { 6, 15398}, { 7, 15399},
            { 8, 15400}, { 9, 15401}, {10, 15402}, {11, 15403},{12, 15404}, {13, 15405}, {14, 15406}, {15, 15407},
        };

        enum2KeyHomings = new Dictionary<int, int>()
        {
            { 0, 15412}, { 1, 15413},{ 2, 15414}, { 3, 15415},
        };

        enum2KeyUints = new Dictionary<int, int>()
        {
            { 0, 15420}, { 1, 15421},  { 2, 15422}, { 3, 15423},
        };
    }

    /// <summary>
    /// Splits the key into key / 256 and key % 256 and compares them with each config's Assort and
    /// No; 15362 gives 60 and 2, producing "Pr60.2 " plus the config name. When several configs
    /// match, the last one wins; with none, enumVal is returned unchanged.
    /// </summary>
    public string GetParamName(int key, string enumVal)
    {
        var assort = key / 256;
        var no = key % 256;
        foreach (var paramConfig in configs)
        {
            if (assort == paramConfig.Assort && no == paramConfig.No)
            {
                enumVal = "Pr" + paramConfig.Assort.ToString() + "." + paramConfig.No.ToString() + " " + paramConfig.Name;
            }
        }
        return enumVal;
    }

    /// <summary>
    /// Returns the input as is; no label is turned back into an enum.
    /// </summary>
    public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
    {
        return value;
    }
}
