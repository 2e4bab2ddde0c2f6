/*
 * Holds one PLC variable's name, ADS data type, size and value in public fields, with no
 * validation.
 */
using TwinCAT.Ads;
using HMI.Core.Interfaces;


namespace HMI.Core.AdsConnectivity
{
    public class PlcVarData
    {
        public string VariableName;
        public AdsDatatypeId VariableType;
        public int VariableSize;
        public object VariableValue;
    }
}
