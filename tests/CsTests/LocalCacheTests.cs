/*
 * Tests LocalCache on a new, randomly named temporary application folder for each test, covering
 * the saved version numbers and the tables cached by index.
 */
using System.Data;
using System.IO;
using LocalCacheDateVersion;
using NUnit.Framework;

[assembly: Apartment(System.Threading.ApartmentState.STA)]

namespace CsTests
{
    public class LocalCacheTests
    {
        string appPath;

        [SetUp]
        public void NewAppFolder()
        {
            // The trailing slash matters: every path here is built as appPath + "bin/…" by plain
            // concatenation.
            appPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) + "/";
            Directory.CreateDirectory(appPath + "bin");
        }

        [Test]
        public void VersionsStartAtZeroAndAreSaved()
        {
            var cache = new LocalCache(appPath);
            var xml = new DataTable();
            xml.ReadXml(appPath + "bin/LocalCacheDateVersion.xml");
            // Per these asserts a new cache writes 31 versions, indexes 0 to 30, each starting at
            // 0; index 31 reads as -1.
            Assert.That(xml.Rows.Count, Is.EqualTo(31));
            Assert.That(cache.GetLocalCacheDateVersionValue(30), Is.EqualTo(0));
            Assert.That(cache.GetLocalCacheDateVersionValue(31), Is.EqualTo(-1));
            cache.SaveLocalCacheDateVersionValue(7, 12);
            // A second LocalCache on the same folder proves the value reached the file and was not
            // only kept in memory.
            Assert.That(new LocalCache(appPath).GetLocalCacheDateVersionValue(7), Is.EqualTo(12));
        }

        [Test]
        public void CachedTableIsSavedAndReadBack()
        {
            var cache = new LocalCache(appPath);
            Assert.That(cache.ReadLocalCacheDate(3), Is.Null);
            var table = new DataTable("3");
            table.Columns.Add("id", typeof(int));
            table.Columns.Add("name");
            table.Rows.Add(1, "一号楼");
            cache.SaveLocalCacheDate(3, table);
            var back = cache.ReadLocalCacheDate(3);
            Assert.That(back.Rows[0]["name"], Is.EqualTo("一号楼"));
            Assert.That(back.Columns["id"].DataType, Is.EqualTo(typeof(int)));
        }
    }
}
