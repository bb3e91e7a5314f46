/*
 * Tests three things. The partner configuration fails its static initialization when its data file
 * is missing. The example program, run as a mono child process, prints the values read from the
 * files beside it. The monitor section's hosts and statistics are read from temporary config files
 * opened through OpenMappedExeConfiguration.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using OBTARIX.Configuration;
using Xunit;

namespace CsTests
{
    public class HostsAndPartnerTests
    {
        [Fact]
        public void PartnerConfigReportsAMissingHwphone()
        {
            // The test host's folder holds no hwphone.txt.
            Exception error = Assert.Throws<TypeInitializationException>(() => D_Partner.Configuration.Config.PageSize);
            // The expected chain is TypeInitializationException wrapping
            // ConfigurationErrorsException, which wraps FileNotFoundException.
            Assert.IsType<FileNotFoundException>(Assert.IsType<ConfigurationErrorsException>(error.InnerException).InnerException);
        }

        [Fact]
        public void ExampleReadsItsSettingsAndTkNoFromHwphoneBesideTheProgram()
        {
            // Finds the example's build folder by swapping the tests/CsTests segment of this
            // test's output path for examples/Example.
            string folder = AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "CsTests"), Path.Combine("examples", "Example"));
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(folder, "Example.exe") + "\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                WorkingDirectory = Path.GetTempPath()
            };
            // MONO_IOMAP=all makes Mono resolve paths without regard to case or backslashes.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process example = Process.Start(start))
            {
                // Reading all output before WaitForExit keeps a full output pipe from blocking the
                // child.
                string output = example.StandardOutput.ReadToEnd();
                example.WaitForExit();
                Assert.Equal(0, example.ExitCode);
                Assert.Contains("D_Partner: APReceiveTimeOut 30, PageSize 20, TimeOut 60, LogMsg False, ShowMsg 1, IsOpens 1, TkNo: TK-20261215", output);
                Assert.Contains("UFED Report Manager 1.8.5.0,", output);
            }
        }

        private static HostConfig OpenHosts(string hosts)
        {
            string file = Path.Combine(Path.GetTempPath(), "hosts-" + Guid.NewGuid().ToString("N") + ".config");
            // The section declaration names HostConfig and its assembly, so the configuration
            // system can build the handler for the monitor element.
            File.WriteAllText(file, "<configuration><configSections><section name='monitor' type='OBTARIX.Configuration.HostConfig, OBTARIX' /></configSections>"
                + "<monitor><Hosts>" + hosts + "</Hosts></monitor></configuration>");
            var map = new ExeConfigurationFileMap { ExeConfigFilename = file };
            return (HostConfig)ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None).GetSection("monitor");
        }

        [Fact]
        public void HostsAndStatisticsAreRead()
        {
            HostConfig config = OpenHosts(
                "<add name='web' protocol='http' address='localhost' username='ops' password='pw' sendmail='true'>"
                + "<statistics><add name='cpu' showname='CPU load' groupby='minute' insertdb='true' /><add name='disk' /></statistics></add>"
                + "<add name='db' protocol='tcp' address='localhost' />");

            Host[] hosts = config.hostCollect.Cast<Host>().ToArray();
            Assert.Equal(new[] { "web", "db" }, hosts.Select(host => host.Name));
            Assert.Equal("http", hosts[0].Protocol);
            Assert.Equal("localhost", hosts[0].Address);
            Assert.Equal("ops", hosts[0].UserName);
            Assert.Equal("pw", hosts[0].Password);
            Assert.True(hosts[0].SendMail);
            // SendMail is absent on the second host, and the test expects it to read as false.
            // InsertDB is treated the same way below.
            Assert.False(hosts[1].SendMail);

            statistic[] statistics = hosts[0].MonList.Cast<statistic>().ToArray();
            Assert.Equal("CPU load", statistics[0].ShowName);
            Assert.Equal("minute", statistics[0].groupby);
            Assert.True(statistics[0].InsertDB);
            Assert.False(statistics[1].InsertDB);
            // A host without a statistics element is expected to give an empty MonList rather than
            // null.
            Assert.Empty(hosts[1].MonList);
        }

        [Fact]
        public void TwoHostsOfOneNameAreAnError()
        {
            // Duplicate host names are expected to make reading the section throw.
            Assert.Throws<ConfigurationErrorsException>(() => OpenHosts("<add name='web' protocol='http' /><add name='web' protocol='tcp' />"));
        }
    }
}
