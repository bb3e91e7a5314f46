using System;
using System.Data;

namespace galteDor.MES.Model
{
    /// <summary>
    /// One value of a lookup list of the MES configuration, for a transaction type.
    /// </summary>
    public class LookUpItem
    {
        public string LookUpName { get; set; }
        public string TransType { get; set; }
        public string LookUpValue { get; set; }
        public int FailCountRestrict { get; set; }

        /// <summary>
        /// Builds the item from a row of the lookup table, without its fail-count restriction.
        /// </summary>
        public static LookUpItem LoadFromDataRow(DataRow dr)
        {
            LookUpItem item = new LookUpItem();
            item.LookUpName = dr["LookUpName"].ToString();
            item.TransType = dr["TransType"].ToString();
            item.LookUpValue = dr["LookUpValue"].ToString();
            return item;
        }

        /// <summary>
        /// Builds the item from a row of the lookup table, with its fail-count restriction.
        /// </summary>
        public static LookUpItem LoadFailCountRestrict(DataRow dr)
        {
            LookUpItem item = LoadFromDataRow(dr);
            item.FailCountRestrict = Convert.ToInt32(dr["FailCountRestrict"]);
            return item;
        }
    }
}
