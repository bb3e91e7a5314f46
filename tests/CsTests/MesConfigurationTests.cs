/*
 * Checks a configuration reader against the fixed control and lookup data it is expected to hold,
 * such as plant P01, three ShiftStart rows and DefectCode lookups. GetControlValue gives one row,
 * and GetControlValue2 gives every row. Both give null for an unknown name unless a default is
 * passed, in which case GetControlValue2 makes one row from that default.
 */
using System.Linq;
using galteDor.MES.Configuration;
using galteDor.MES.Model;
using Xunit;

namespace CsTests
{
    public class MesConfigurationTests
    {
        [Fact]
        public void GetControlValueReadsTheServicesValue()
        {
            EControlValue value = ConfigurationManager.GetControlValue("PlantCode");
            Assert.Equal("PlantCode", value.ControlName);
            Assert.Equal("P01", value.ControlValue);
            // ShiftStart exists, so the "00:00" default is ignored and the first of its three rows
            // ("06:00") comes back.
            Assert.Equal("06:00", ConfigurationManager.GetControlValue("ShiftStart", "00:00").ControlValue);
        }

        [Fact]
        public void MissingControlGivesNullOrTheDefault()
        {
            Assert.Null(ConfigurationManager.GetControlValue("NoSuchControl"));
            Assert.Null(ConfigurationManager.GetControlValue2("NoSuchControl"));
            EControlValue fallback = Assert.Single(ConfigurationManager.GetControlValue2("NoSuchControl", "42"));
            Assert.Equal("NoSuchControl", fallback.ControlName);
            Assert.Equal("42", fallback.ControlValue);
        }

        [Fact]
        public void GetControlValue2GivesEveryRow()
        {
            Assert.Equal(new[] { "06:00", "14:00", "22:00" },
                ConfigurationManager.GetControlValue2("ShiftStart").Select(value => value.ControlValue));
        }

        [Fact]
        public void GetLookupValueByNameAndByTransactionType()
        {
            var byName = ConfigurationManager.GetLookupValue("DefectCode");
            Assert.Equal(new[] { "SCRATCH", "DENT" }, byName.Select(item => item.LookUpValue));
            // A lookup by name alone gives rows whose FailCountRestrict is 0, while rows found
            // with a second argument carry their own limits (1 and 5 below).
            Assert.All(byName, item => Assert.Equal(0, item.FailCountRestrict));

            LookUpItem repair = Assert.Single(ConfigurationManager.GetLookupValue("DefectCode", "Repair"));
            Assert.Equal("REWORK", repair.LookUpValue);
            Assert.Equal(1, repair.FailCountRestrict);
            Assert.Equal(5, ConfigurationManager.GetLookupValue("DefectCode", "LookUpName")[1].FailCountRestrict);
        }

        [Fact]
        public void MissingLookupGivesNull()
        {
            Assert.Null(ConfigurationManager.GetLookupValue("NoSuchLookup"));
            // The lookup name exists but no row matches "Repair", and the result is null rather
            // than an empty list.
            Assert.Null(ConfigurationManager.GetLookupValue("HoldReason", "Repair"));
        }
    }
}
