// Stand-in for DDNP.Layers.DSL.Wavelet, the client of the MES remoting service, which can't be
// had here. Read answers from MESData.xml beside this assembly, which stands in for the
// service's database.
using System;
using System.Collections.Specialized;
using System.Data;
using System.IO;

namespace DDNP.Layers.DSL
{
    public static class Wavelet
    {
        /// <summary>
        /// Answers the request named by ActionName with a DataSet whose first table holds the
        /// matching rows (none where nothing matches).
        /// </summary>
        public static object Read(NameValueCollection nvc)
        {
            DataSet data = new DataSet();
            data.ReadXml(Path.Combine(Path.GetDirectoryName(typeof(Wavelet).Assembly.Location), "MESData.xml"));
            switch (nvc["ActionName"])
            {
                case "GetControlValue":
                    return Select(data.Tables["ControlValues"], "ControlName", nvc["controlname"]);
                case "GetLookUpValue":
                    return Select(data.Tables["LookUps"], "LookUpName", nvc["strLookUpName"], "TransType", nvc["strTransType"]);
                default:
                    throw new NotSupportedException("The MES service has no action '" + nvc["ActionName"] + "'.");
            }
        }

        /// <summary>
        /// The rows of table whose columns hold the given values, given as column, value pairs.
        /// </summary>
        private static DataSet Select(DataTable table, params string[] columnValues)
        {
            DataTable answer = table.Clone();
            foreach (DataRow row in table.Rows)
            {
                bool match = true;
                for (int i = 0; i < columnValues.Length; i += 2)
                {
                    match &= row[columnValues[i]].ToString() == columnValues[i + 1];
                }

                if (match)
                {
                    answer.ImportRow(row);
                }
            }

            DataSet result = new DataSet();
            result.Tables.Add(answer);
            return result;
        }
    }
}
