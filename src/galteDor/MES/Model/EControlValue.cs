using System.Data;

namespace galteDor.MES.Model
{
    /// <summary>
    /// One control value of the MES configuration: the control's name and its value.
    /// </summary>
    public class EControlValue
    {
        public string ControlName { get; set; }
        public string ControlValue { get; set; }

        public EControlValue(string controlName, string controlValue)
        {
            ControlName = controlName;
            ControlValue = controlValue;
        }

        /// <summary>
        /// Builds the value from a row of the control-value table.
        /// </summary>
        public static EControlValue LoadFromDataRow(DataRow dr)
        {
            return new EControlValue(dr["ControlName"].ToString(), dr["ControlValue"].ToString());
        }
    }
}
