using System.Collections.Generic;
using System.Data;
using galteDor.MES.Model;
using galteDor.MES.Configuration;
using System.Collections.Specialized;
using DDNP.Layers.DSL;

namespace galteDor.MES.Configuration
{
    /// <summary>
    /// Class for querying configuration manager
    /// </summary>
    public class ConfigurationManager
    {
        #region constant
        private const string ACTION_NAME = "ActionName";
        #endregion

        /// <summary>
        /// Default constructor of class
        /// </summary>
        public ConfigurationManager()
        { }

        /// <summary>
        /// Query the configuration manager for parameter config
        /// </summary>
        /// <param name="controlName"></param>
        /// <returns></returns>
        public static EControlValue GetControlValue(string controlName)
        {
            // Passing null as the default means a missing setting returns null.
            return GetControlValue(controlName, null);
        }

        private static System.Collections.Specialized.NameValueCollection GetNVC()
        {
            // A new collection is built on every call, so the keys set by one request never carry
            // over into another.
            System.Collections.Specialized.NameValueCollection nvc = new System.Collections.Specialized.NameValueCollection();

            nvc.Add("@RemotingServiceName", "MES");
            nvc.Add("V2", "V2");
            nvc.Add(ACTION_NAME, "");

            return nvc;
        }

        /// <summary>
        /// Query the configuration manager for parameter config
        /// </summary>
        /// <param name="controlName">Name of Parameter</param>
        /// <param name="defaultValue">Default return value in case the parameter is not existed</param>
        /// <returns></returns>
        public static EControlValue GetControlValue(string controlName, string defaultValue)
        {
            IList<EControlValue> controlValues = GetControlValue2(controlName, defaultValue);
            if (controlValues == null || controlValues.Count == 0)
            {
                return null;
            }
            // Only the first row is returned, and the rest are dropped. The result is null when
            // nothing is found and no default was given.
            return controlValues[0];
        }

        /// <summary>
        /// Query the configuration manager for list of parameter config
        /// </summary>
        /// <param name="controlName"></param>
        /// <returns></returns>
        public static IList<EControlValue> GetControlValue2(string controlName)
        {
            // Passing null as the default means a missing setting returns null rather than a
            // fallback entry.
            return GetControlValue2(controlName, null);
        }
        /// <summary>
        /// Query the configuration manager for list of parameter config
        /// </summary>
        /// <param name="controlName">Normal configuration parameter name</param>
        /// <param name="defaultValue">Default value in case the parameter is not exist</param>
        /// <returns></returns>
        public static IList<EControlValue> GetControlValue2(string controlName, string defaultValue)
        {

            IList<EControlValue> controlValues = new List<EControlValue>();

            NameValueCollection nvc = GetNVC();
            // GetNVC already adds this key with an empty value, so the indexer is used to replace
            // it. Calling Add would append a second value to the same key instead.
            nvc[ACTION_NAME] = "GetControlValue";
            nvc["controlname"] = controlName;
            DataSet ds = Wavelet.Read(nvc) as DataSet;
            if (ds.Tables.Count == 0 || ds.Tables[0].Rows.Count == 0)
            {
                // With no default, the result is null rather than an empty list, so callers must
                // check for null.
                if (defaultValue == null)
                    return null;
                else
                {
                    // The default is only used when the service returns no rows. It is wrapped as
                    // a single entry under the requested name.
                    controlValues.Add(new EControlValue(controlName, defaultValue));
                    return controlValues;
                }
            }
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                controlValues.Add(EControlValue.LoadFromDataRow(dr));
            }
            return controlValues;

        }

        /// <summary>
        /// Query the configuration manager for lookup values
        /// </summary>
        /// <param name="lookupname">Look Up Name</param>
        /// <returns></returns>
        public static IList<LookUpItem> GetLookupValue(string lookupname)
        {
            IList<LookUpItem> lstItems = new List<LookUpItem>();

            NameValueCollection nvc = GetNVC();
            nvc[ACTION_NAME] = "GetLookUpValue";
            nvc["strLookUpName"] = lookupname;
            // The transaction type is fixed to "LookUpName" here; the other overload lets the
            // caller choose it.
            nvc["strTransType"] = "LookUpName";
            DataSet ds = Wavelet.Read(nvc) as DataSet;
            if (ds.Tables.Count == 0 || ds.Tables[0].Rows.Count == 0)
            {
                // An empty result gives null, not an empty list.
                return null;
            }

            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                lstItems.Add(LookUpItem.LoadFromDataRow(dr));
            }

            return lstItems;
        }

        /// <summary>
        /// Query the configuration manager for lookup values of a transaction type
        /// </summary>
        /// <param name="lookupname">Report Filter Name</param>
        /// <param name="TransType">Transaction type</param>
        /// <returns></returns>
        public static IList<LookUpItem> GetLookupValue(string lookupname, string TransType)
        {
            IList<LookUpItem> lstItems = new List<LookUpItem>();

            NameValueCollection nvc = GetNVC();
            nvc[ACTION_NAME] = "GetLookUpValue";
            nvc["strLookUpName"] = lookupname;

            nvc["strTransType"] = TransType;
            DataSet ds = Wavelet.Read(nvc) as DataSet;
            if (ds.Tables.Count == 0 || ds.Tables[0].Rows.Count == 0)
            {
                // An empty result gives null, not an empty list.
                return null;
            }

            foreach (DataRow dr in ds.Tables[0].Rows)
            {
                // This overload builds items with LoadFailCountRestrict, while the single-argument
                // overload uses LoadFromDataRow. The two overloads can therefore fill the items
                // differently.
                lstItems.Add(LookUpItem.LoadFailCountRestrict(dr));
            }
            return lstItems;
        }
    }
}
