/*
 * Converts control-module types to short code prefixes and back, and builds standard module
 * identifiers from a prefix, a zero-padded number and an optional PLC prefix.
 * GetFromShortModuleName rebuilds its lookup table from GetShortModuleNameOf on each call, so the
 * two directions stay in step.
 */
using System;
using System.Collections.Generic;

namespace SeldaRio.BatchXpert.DataBase
{
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ControlModuleNameConverter
    {
        /// <summary>
        /// Enum values that have no case here, such as Material and Unknown, fall to the default
        /// and throw ArgumentException.
        /// </summary>
        public static string GetShortModuleNameOf(EnumControlModules moduleType)
        {
            switch (moduleType)
            {

                case EnumControlModules.Actuator:
                    return "Act";
                case EnumControlModules.DigitalInput:
                    return "DIn";
                case EnumControlModules.AnalogInput:
                    return "AIn";
                case EnumControlModules.Counter:
                    return "Cnt";
                case EnumControlModules.Regulator:
                    return "PID";
                case EnumControlModules.Message:
                    return "Msg";
                case EnumControlModules.Switch:
                    return "Switch";
                case EnumControlModules.ValueX:
                    return "ValX";
                case EnumControlModules.Frequencyconverter:
                    return "FC";
                case EnumControlModules.Polygon:
                    return "Polygon";
                case EnumControlModules.Unit:
                    return "Unit";
                case EnumControlModules.Silo:
                    return "Silo";
                case EnumControlModules.MixingTime:
                    return "MM";
                case EnumControlModules.ModuleX:
                    return "ModuleX";
                default:
                    throw new ArgumentException("The module Type is invalid");
            }
        }
        /// <summary>
        /// Matching ignores case because both the keys and the input are lowered, so "PID" and
        /// "pid" both give Regulator, and the extra alias "FU" gives Frequencyconverter just like
        /// "FC". Two enum values with the same short name would make Dictionary.Add throw, and a
        /// null name throws on ToLower.
        /// </summary>
        public static EnumControlModules GetFromShortModuleName(string ShortModuleName)
        {
            var tmpDictionary = new Dictionary<string, EnumControlModules>();

            foreach (EnumControlModules i in Enum.GetValues(typeof(EnumControlModules)))
            {
                // Material and Unknown have no case in GetShortModuleNameOf and would throw there; Material is
                // added separately below.
                if (i == EnumControlModules.Material || i == EnumControlModules.Unknown) continue;
                tmpDictionary.Add(GetShortModuleNameOf(i).ToLower(), i);
            }
            tmpDictionary.Add("material", EnumControlModules.Material);

            tmpDictionary.Add("fu", EnumControlModules.Frequencyconverter);

            if (tmpDictionary.ContainsKey(ShortModuleName.ToLower()))
            {
                return tmpDictionary[ShortModuleName.ToLower()];
            }

            throw new ArgumentException("The module Type is invalid");
        }
        /// <summary>
        /// D4 pads the number to at least four digits without truncating: Actuator with 12 gives
        /// "Act0012", and with 12345 gives "Act12345".
        /// </summary>
        public static string GetStandardModlueString(EnumControlModules moduleType, int moduleNumber)
        {
            return String.Format("{0}{1:D4}", GetShortModuleNameOf(moduleType), moduleNumber);
        }
        /// <summary>
        /// The PLC number is padded to two digits and put in front, so PLC 3, Actuator, 12 gives
        /// "PLC03:Act0012".
        /// </summary>
        public static string GetStandardModlueString(EnumControlModules moduleType, int moduleNumber, int PlcNo)
        {
            return String.Format("PLC{0:D2}:", PlcNo) + GetStandardModlueString(moduleType, moduleNumber);
        }
    }
}
