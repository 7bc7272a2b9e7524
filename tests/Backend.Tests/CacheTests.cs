/*
 * Tests CacheManager against a fresh temporary folder, since xUnit makes a new instance for each
 * test. The tests cover storing and reading DataSets and streams, reading during repeated
 * rewrites, a damaged index file, hit counting, clearing by date, version and name, names holding
 * a quote, and the default folder. Store saves a one-row DataSet whose single value is the name
 * joined to the hash, so a value read back shows which entry was found. Dispose deletes the folder
 * after each test.
 */
using System;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Xml;
using LocalCaching;
using Xunit;

namespace Backend.Tests
{
    public class CacheTests : IDisposable
    {
        /// <summary>
        /// The path ends in a slash because the tests join file names to it by plain concatenation,
        /// as the index path does.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) + "/";
        private readonly CacheManager cache;

        public CacheTests() { cache = new CacheManager(folder); }

        /// <summary>
        /// The Exists check covers tests that remove the folder themselves, such as the one calling
        /// clearCache().
        /// </summary>
        public void Dispose() { if (Directory.Exists(folder)) Directory.Delete(folder, true); }

        private static DataSet Aduanas(string name)
        {
            var data = new DataSet("Aduanas");
            data.Tables.Add("TblAduLst").Columns.Add("DESTBLADU");
            data.Tables[0].Rows.Add(name);
            return data;
        }

        private void Store(string name, string hash, string version, DateTime when)
        {
            // Example: Store("aduanas", "p1", ...) saves a DataSet whose only value is
            // "aduanasp1".
            cache.storeDataset(name, hash, new DateAndVersion(when, version), Aduanas(name + hash));
        }

        private int Entries() { return cache.RetrieveCacheIndex().Tables["Content"].Rows.Count; }

        [Fact]
        public void StoredDatasetIsReadBackAsTheAskedType()
        {
            Store("aduanas", "p1", "1", DateTime.Now);
            var back = cache.retrieveDataset("aduanas", "p1", typeof(DataSet));
            Assert.Equal("aduanasp1", back.Tables["TblAduLst"].Rows[0]["DESTBLADU"]);
            // The same stored entry is read back as whichever DataSet type is asked for, here
            // DSContent. A hash that was never stored yields null.
            Assert.IsType<DSContent>(cache.retrieveDataset("aduanas", "p1", typeof(DSContent)));
            Assert.Null(cache.retrieveDataset("aduanas", "p2", typeof(DSContent)));
        }

        [Fact]
        public void ReadsWhileTheEntryIsStoredAgainFindItWhole()
        {
            Store("aduanas", "p", "1", DateTime.Now);
            // A background task stores the same entry 200 times while this loop reads it 200
            // times. Every read must find the whole one-row DataSet, never a partly written file.
            var writer = Task.Run(() => { for (var i = 0; i < 200; i++) Store("aduanas", "p", "1", DateTime.Now); });
            for (var i = 0; i < 200; i++)
                Assert.Equal("aduanasp", cache.retrieveDataset("aduanas", "p", typeof(DataSet)).Tables[0].Rows[0][0]);
            writer.Wait();
        }

        [Fact]
        public void AnIndexCutShortIsNeitherTakenForEmptyNorWrittenOver()
        {
            Store("aduanas", "p", "1", DateTime.Now);
            var index = folder + "ContentIndex.xml";
            // Keeping only the first 60 characters leaves XML that fails to parse. The next store
            // must throw XmlException and leave the file exactly as cut, instead of treating it as
            // empty and writing a new index.
            var cut = File.ReadAllText(index).Substring(0, 60);
            File.WriteAllText(index, cut);
            Assert.Throws<XmlException>(() => Store("paises", "p", "1", DateTime.Now));
            Assert.Equal(cut, File.ReadAllText(index));
        }

        [Fact]
        public void StoredStreamIsReadBack()
        {
            using (var s = cache.getStoreStream("logo", "p", new DateAndVersion(DateTime.Now, "1"))) s.Write(new byte[] { 1, 2, 3 }, 0, 3);
            // ReadBytes(10) asks for more than was written, so the equality also proves the stream
            // ends after the three bytes.
            using (var s = cache.retrieveStream("logo", "p")) Assert.Equal(new byte[] { 1, 2, 3 }, new BinaryReader(s).ReadBytes(10));
            Assert.Null(cache.retrieveStream("logo", "q"));
        }

        [Fact]
        public void DateAndVersionCountsHitsThatSurviveAReplacement()
        {
            var when = new DateTime(2026, 3, 4, 5, 6, 7);
            Store("paises", "p", "v1", when);
            var found = cache.getDateAndVersion("paises", "p");
            Assert.Equal(when, found.Timestamp);
            Assert.Equal("v1", found.Version);
            // Together with the lookup above, this makes the two hits that the later assertion
            // expects. The lookup of an unknown hash returns null.
            cache.getDateAndVersion("paises", "p");
            Assert.Null(cache.getDateAndVersion("paises", "x"));
            // Storing the same name and hash again replaces the entry. The test expects one index
            // row, one cache file, the new version "v2", and the hit count of 2 kept.
            Store("paises", "p", "v2", when);
            var row = (DSContent.ContentRow)cache.RetrieveCacheIndex().Tables["Content"].Rows[0];
            Assert.Equal(new object[] { 1, "v2", 2 }, new object[] { Entries(), row.Version, row.HitCount });
            Assert.Single(Directory.GetFiles(folder, "paises*.cache"));
            Assert.Equal("paisesp", cache.retrieveDataset("paises", "p", typeof(DataSet)).Tables[0].Rows[0][0]);
        }

        [Fact]
        public void ClearingRemovesOnlyTheChosenEntries()
        {
            Store("a", "old", "1", DateTime.Now.AddDays(-10));
            Store("a", "new", "2", DateTime.Now);
            Store("b", "p", "1", DateTime.Now);
            // The cutoff is one day ago, so only the ten-day-old "a"/"old" entry goes and "b"
            // stays.
            cache.clearCache(DateTime.Now.AddDays(-1));
            Assert.Equal(new[] { "new" }, Params("a"));
            Store("a", "good", "1", DateTime.Now);
            // With name "a" and version "1", the entry "new" at version "2" is removed and "good"
            // at version "1" is kept. Entries under other names, such as "b", are untouched.
            cache.clearCache("a", "1");
            Assert.Equal(new[] { "good" }, Params("a"));
            cache.clearCache("a");
            Assert.Empty(Params("a"));
            cache.unStoreCache("b", "p");
            Assert.Equal(0, Entries());
            Assert.Empty(Directory.GetFiles(folder, "*.cache"));
            Store("b", "p", "1", DateTime.Now);
            // Clearing everything removes the folder itself, yet the index can still be read and
            // shows no entries.
            cache.clearCache();
            Assert.False(Directory.Exists(folder));
            Assert.Equal(0, Entries());
        }

        [Fact]
        public void ListParamsListsTheHashesOfANameHoldingAQuote()
        {
            // The apostrophe checks that ListParams matches a name holding a quote. It must return
            // only that name's hashes, in the order they were stored.
            Store("o'brien", "h1", "1", DateTime.Now);
            Store("o'brien", "h2", "1", DateTime.Now);
            Store("other", "h3", "1", DateTime.Now);
            Assert.Equal(new[] { "h1", "h2" }, Params("o'brien"));
        }

        private string[] Params(string name)
        {
            var list = cache.ListParams(name);
            var result = new string[list.Count];
            list.CopyTo(result, 0);
            return result;
        }

        [Fact]
        public void DefaultConstructorCachesUnderTheUsersAppDataFolder()
        {
            // The parameterless constructor writes under LocalApplicationData/LocalCaching,
            // outside the per-test folder, so the test removes its own entry at the end.
            var shared = new CacheManager();
            shared.storeDataset("default", "p", new DateAndVersion(DateTime.Now, "1"), Aduanas("x"));
            var file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LocalCaching", "ContentIndex.xml");
            Assert.True(File.Exists(file));
            Assert.Equal("x", shared.retrieveDataset("default", "p", typeof(DataSet)).Tables[0].Rows[0][0]);
            shared.unStoreCache("default", "p");
        }
    }
}
