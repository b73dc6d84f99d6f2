/*
 * Builds a throwaway config root in the temp folder holding a series definition file, and points
 * the process at it through XDG_CONFIG_HOME and the current directory. It then checks that Search
 * maps model names onto products, including the catch-all product for models no pattern matches.
 * The finally block restores the directory, the variable and the shared callback, since other test
 * classes read them.
 */
using System;
using System.IO;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using Xunit;

// This class sets process-wide state (an environment variable, the current directory) that the other classes read.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Minas6Tools.Tests
{
    public class SearchTests
    {
        [Fact]
        public void ProductsComeFromTheSeriesFileAndUnknownModelsGetTheCatchAll()
        {
            var root = Path.Combine(Path.GetTempPath(), "m6search" + Guid.NewGuid().ToString("N"));
            // On Unix, ApplicationData follows XDG_CONFIG_HOME, so the next path resolves under
            // root.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(root, "appdata"));
            var appDef = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvolin Industry", "PANATERM", "ini", "def");
            Directory.CreateDirectory(Path.Combine(appDef, "MINAS-A6"));
            Directory.CreateDirectory(Path.Combine(root, "ini", "def"));
            // Defines a single series whose pattern ^MAD.* matches the model name looked up below.
            File.WriteAllLines(Path.Combine(root, "ini", "def", "SeriesType.def5"),
                new[] { "SERIES CODE", "name,regex", "\"MINAS-A6\"", "\"^MAD.*\"", "END" });
            var oldDir = Environment.CurrentDirectory;
            try
            {
                Environment.CurrentDirectory = root;
                var search = Search.Instance;
                // Returning 3 for the series gives MixedModel gantry support in the asserts below;
                // any other name gets -1.
                search.PANATERMReadGantryInformation = name => name == "MINAS-A6" ? 3 : -1;
                search.AddProductsConfig();

                var a6 = search.GetProduct("MADL0A3BN");
                Assert.Equal("MINAS-A6", a6.Name);
                Assert.True(a6.GantrySupport);
                Assert.Equal(Product.GantryType.MixedModel, a6.GantryValidType);

                var other = search.GetProduct("XYZ");
                // A model that matches no pattern falls back to the dashed catch-all product,
                // which has no gantry support.
                Assert.Equal("--------", other.Name);
                Assert.False(other.GantrySupport);
            }
            finally
            {
                Environment.CurrentDirectory = oldDir;
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", null);
                Search.Instance.PANATERMReadGantryInformation = null;
                Directory.Delete(root, true);
            }
        }
    }
}
