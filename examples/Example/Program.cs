/*
 * Calls each configuration library once and prints one console line per library. A timestamp is
 * written into a settings file in the temp folder and saved. It is then read back through a second
 * ReadWriteConfig, so the printed value comes from the file and not from the first object. The
 * other reads take their data from the folder holding this assembly or from the monitor section of
 * the application's config file. The lockdown library is driven through three calls in order: set
 * the file, load it, then ask about one control.
 */
using System;
using System.IO;
using System.Linq;
using Alsavan.Configuration.IO;
using ContentManager.Configuration;
using OBTARIX.Configuration;
using Quest.PowerGUI.Configuration;

namespace Example
{
    /// <summary>
    /// Uses each configuration library once, as a caller would, and prints what comes back.
    /// </summary>
    public static class Program
    {
        public static void Main()
        {
            string folder = Path.GetDirectoryName(typeof(Program).Assembly.Location);

            string settingsFile = Path.Combine(Path.GetTempPath(), "example-settings.xml");
            ReadWriteConfig settings = new ReadWriteConfig(settingsFile);
            // The "s" format gives a sortable timestamp whose text does not depend on the current
            // culture, so writing it and reading it back give the same string.
            settings["Example"].Set("LastRun", DateTime.Now.ToString("s"));
            settings.Save();
            Console.WriteLine("Alsavan LastRun: " + new ReadWriteConfig(settingsFile)["Example"].Get("LastRun"));

            PriceSurfer.Configuration.Config.ConfigFileName = folder;
            Console.WriteLine("PriceSurfer AppTitle: " + PriceSurfer.Configuration.Config.GetAPPTitle);

            Console.WriteLine("ContentManager: " + AppConfig.Title + " " + AppConfig.Version
                + ", images: " + string.Join(" ", FileExts.GetSupportedExt(GlobalTypes.eType.Images)));

            Console.WriteLine("D_Partner: APReceiveTimeOut " + D_Partner.Configuration.Config.APReceiveTimeOut
                + ", PageSize " + D_Partner.Configuration.Config.PageSize + ", TimeOut " + D_Partner.Configuration.Config.TimeOut
                + ", LogMsg " + D_Partner.Configuration.Config.LogMsg + ", ShowMsg " + D_Partner.Configuration.Config.ShowMsg
                + ", IsOpens " + D_Partner.Configuration.Config.IsOpens + ", TkNo: " + D_Partner.Configuration.Config.TkNo);

            // The program's config file must declare a monitor section whose handler is
            // HostConfig; a section of any other type makes this cast throw.
            HostConfig monitor = (HostConfig)System.Configuration.ConfigurationManager.GetSection("monitor");
            foreach (Host host in monitor.hostCollect)
            {
                Console.WriteLine("OBTARIX host " + host.Name + " (" + host.Protocol + "://" + host.Address + "), statistics: "
                    + string.Join(", ", host.MonList.Cast<statistic>().Select(statistic => statistic.ShowName)));
            }

            Console.WriteLine("MES PlantCode: " + galteDor.MES.Configuration.ConfigurationManager.GetControlValue("PlantCode").ControlValue);

            LockdownConfiguration.InitLockdownReference(Path.Combine(folder, "lockdown.xml"));
            LockdownConfiguration.LoadConfiguration();
            Console.WriteLine("PowerGUI lockdown: " + LockdownConfiguration.GetLockDownStatus(new Guid("5c0f1c7e-8a4b-4d2e-9f1a-3b6d7e8f9a01")));
        }
    }
}
