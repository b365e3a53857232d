/*
 * Defines four enums that classify batches, control modules, parameter types and the way a
 * parameter is shown. Each member carries a LocalizedDisplayName attribute built from a key of the
 * form Name.DisplayName plus its own enum type, which is where its shown text comes from. All four
 * are Serializable and ComVisible, so their integer values can leave this assembly. Renumbering a
 * member changes what values already stored or passed over COM mean.
 */
using System;
using System.Runtime.InteropServices;
using SeldaRio.Localization;

namespace SeldaRio.BatchXpert.DataBase
{
    #region "enum EnumBatchType"
    /// <summary>
    /// Batch kinds are signed. CIP and Sterilization are negative, while the production kinds are
    /// zero or more, so the sign alone tells the two groups apart.
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public enum EnumBatchType
    {
        [LocalizedDisplayName("CIP.DisplayName", typeof(EnumBatchType))] CIP = -1,
        [LocalizedDisplayName("Sterilization.DisplayName", typeof(EnumBatchType))] Sterilization = -2,
        [LocalizedDisplayName("Production.DisplayName", typeof(EnumBatchType))] Production = 0,
        [LocalizedDisplayName("MinorProduciton.DisplayName", typeof(EnumBatchType))] MinorProduciton = 1,
        /// <summary>
        /// SideProduction is 10, leaving 2 to 9 unused between it and MinorProduciton.
        /// </summary>
        [LocalizedDisplayName("SideProduction.DisplayName", typeof(EnumBatchType))] SideProduction = 10
    }
    #endregion
    #region "enum EnumControlModules"
    /// <summary>
    /// Module kinds are plain numbers with gaps, as 12 to 14 and 16 to 18 have no member.
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public enum EnumControlModules
    {
        /// <summary>
        /// Unknown is 0, so an unset field of this type reads as Unknown.
        /// </summary>
        [LocalizedDisplayName("Unknown.DisplayName", typeof(EnumControlModules))] Unknown = 0,
        [LocalizedDisplayName("Actuator.DisplayName", typeof(EnumControlModules))] Actuator = 1,
        [LocalizedDisplayName("DigitalInput.DisplayName", typeof(EnumControlModules))] DigitalInput = 2,
        [LocalizedDisplayName("AnalogInput.DisplayName", typeof(EnumControlModules))] AnalogInput = 3,
        [LocalizedDisplayName("Counter.DisplayName", typeof(EnumControlModules))] Counter = 4,
        [LocalizedDisplayName("Regulator.DisplayName", typeof(EnumControlModules))] Regulator = 5,
        [LocalizedDisplayName("Message.DisplayName", typeof(EnumControlModules))] Message = 6,
        [LocalizedDisplayName("Switch.DisplayName", typeof(EnumControlModules))] Switch = 7,
        [LocalizedDisplayName("ValueX.DisplayName", typeof(EnumControlModules))] ValueX = 8,
        [LocalizedDisplayName("Frequencyconverter.DisplayName", typeof(EnumControlModules))] Frequencyconverter = 9,
        [LocalizedDisplayName("Polygon.DisplayName", typeof(EnumControlModules))] Polygon = 10,
        [LocalizedDisplayName("Unit.DisplayName", typeof(EnumControlModules))] Unit = 11,
        /// <summary>
        /// Silo jumps to 15, and ModuleX and Material to 19 and 20. New members must not reuse any
        /// number here.
        /// </summary>
        [LocalizedDisplayName("Silo.DisplayName", typeof(EnumControlModules))] Silo = 15,
        [LocalizedDisplayName("ModuleX.DisplayName", typeof(EnumControlModules))] ModuleX = 19,
        [LocalizedDisplayName("Material.DisplayName", typeof(EnumControlModules))] Material = 20,
        [LocalizedDisplayName("MixingTime.DisplayName", typeof(EnumControlModules))] MixingTime = 21
    }
    #endregion
    #region "enum EnumParameterType"
    // Achtung Wert niemals doppelt verwenden
    // benutzte Werte 0 1 2 4 8 16 32 64 128 129

    [Serializable]
    [ComVisible(true)]
    public enum EnumParameterType
    {
        /// <summary>
        /// SetpointAndValue is 0, the default value for a field of this type.
        /// </summary>
        [LocalizedDisplayName("SetpointAndValue.DisplayName", typeof(EnumParameterType))] SetpointAndValue = 0,
        [LocalizedDisplayName("OnlySetpoint.DisplayName", typeof(EnumParameterType))] OnlySetpoint = 1,
        [LocalizedDisplayName("OnlyValue.DisplayName", typeof(EnumParameterType))] OnlyValue = 2,
        [LocalizedDisplayName("Enumeration.DisplayName", typeof(EnumParameterType))] Enumeration = 4,
        [LocalizedDisplayName("TimeInSeconds.DisplayName", typeof(EnumParameterType))] TimeInSeconds = 8,
        [LocalizedDisplayName("TimeInMinutes.DisplayName", typeof(EnumParameterType))] TimeInMinutes = 16,
        [LocalizedDisplayName("TimeInHours.DisplayName", typeof(EnumParameterType))] TimeInHours = 32,
        [LocalizedDisplayName("TimeInDays.DisplayName", typeof(EnumParameterType))] TimeInDays = 64,
        /// <summary>
        /// From OnlySetpoint up to MaterialType each value is a power of two. No [Flags] attribute
        /// is set, so each member is one distinct number, and Material's 129 sits directly above
        /// MaterialType's 128.
        /// </summary>
        [LocalizedDisplayName("MaterialType.DisplayName", typeof(EnumParameterType))] MaterialType = 128,
        [LocalizedDisplayName("Material.DisplayName", typeof(EnumParameterType))] Material = 129
        // Achtung Wert niemals doppelt verwenden
    }
    #endregion
    #region "enum EnumParameterVisuType"

    // Achtung Wert niemals doppelt verwenden
    // benutzte Werte 0 1 2 4

    [Serializable]
    [ComVisible(true)]
    public enum EnumParameterVisuType
    {
        /// <summary>
        /// Standard is 0, and the other visualisation kinds take 1, 2 and 4.
        /// </summary>
        [LocalizedDisplayName("Standard.DisplayName", typeof(EnumParameterVisuType))] Standard = 0,
        [LocalizedDisplayName("EndCondition.DisplayName", typeof(EnumParameterVisuType))] EndCondition = 1,
        [LocalizedDisplayName("ManualOperation.DisplayName", typeof(EnumParameterVisuType))] ManualOperation = 2,
        [LocalizedDisplayName("AlarmCondition.DisplayName", typeof(EnumParameterVisuType))] AlarmCondition = 4
    }

    #endregion
}
