using System;
using System.IO;

namespace CsTests
{
    /// <summary>
    /// Runs a static callback in a new AppDomain, where the libraries' cached statics start afresh,
    /// and returns what the callback stored with SetResult.
    /// </summary>
    public static class FreshDomain
    {
        public static object Run(CrossAppDomainDelegate callback, string applicationBase = null)
        {
            AppDomainSetup setup = new AppDomainSetup { ApplicationBase = applicationBase ?? AppDomain.CurrentDomain.BaseDirectory };
            AppDomain domain = AppDomain.CreateDomain("fresh", null, setup);
            try
            {
                domain.DoCallBack(callback);
                return domain.GetData("result");
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        public static void SetResult(object result)
        {
            AppDomain.CurrentDomain.SetData("result", result);
        }

        /// <summary>A copy of the test output folder, for tests that change its data files.</summary>
        public static string CopyOfOutputFolder()
        {
            string folder = Path.Combine(Path.GetTempPath(), "CsTests-" + Guid.NewGuid().ToString("N"));
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*", SearchOption.AllDirectories))
            {
                string target = folder + file.Substring(AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/').Length);
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            return folder;
        }
    }
}
