using System;
using System.Collections.Specialized;
using System.Data;
using System.IO;

namespace LocalCaching
{
    ///<summary>Manager class for the local file caching module.</summary>
    public class CacheManager : ICacheService
    {
        private const string mCacheRelativeFolder = "\\LocalCaching\\";
        private readonly string mCacheFullPath;
        private static readonly object sIndexLock = new object();

        public CacheManager() { mCacheFullPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + mCacheRelativeFolder; }

        public CacheManager(string ContainerPath) { mCacheFullPath = ContainerPath; }

        public void clearCache()
        {
            lock (sIndexLock)
            {
                try
                {
                    var dir = new DirectoryInfo(mCacheFullPath);
                    // The whole folder, index included, is deleted; the next access recreates an
                    // empty index.
                    if (dir.Exists) dir.Delete(true);
                }
                catch { } // could be read-only location
            }
        }

        public void clearCache(DateTime minbirth)
        {
            // The date is turned into local-time text for the filter, so it matches stored
            // timestamps only under the current culture's date format.
            lock (sIndexLock) { var c = GetContentDataset(); DeleteMeetingCriteria(c, "Timestamp < '" + minbirth.ToLocalTime() + "'"); PersistContent(c); }
        }

        public void clearCache(string name)
        {
            lock (sIndexLock) { var c = GetContentDataset(); DeleteMeetingCriteria(c, "Name = '" + EscapeFilterValue(name) + "'"); PersistContent(c); }
        }

        public void clearCache(string name, string GoodVersion)
        {
            // Rows of this name whose version differs from GoodVersion are removed; rows with the
            // good version stay.
            lock (sIndexLock) { var c = GetContentDataset(); DeleteMeetingCriteria(c, "(Name = '" + EscapeFilterValue(name) + "') AND (Version <> '" + EscapeFilterValue(GoodVersion) + "')"); PersistContent(c); }
        }

        public void unStoreCache(string name, string paramhash)
        {
            lock (sIndexLock) { var c = GetContentDataset(); var r = FindContentRecord(c, name, paramhash); if (r != null) { PurgeFile(r.FileName); r.Delete(); PersistContent(c); } }
        }

        public DateAndVersion getDateAndVersion(string name, string paramhash)
        {
            DateAndVersion result = null;
            // Reading the date and version also counts as a hit, so this call rewrites the index
            // file.
            lock (sIndexLock) { var c = GetContentDataset(); var r = FindContentRecord(c, name, paramhash); if (r != null) { result = new DateAndVersion(r.Timestamp, r.Version); r.HitCount++; PersistContent(c); } }
            return result;
        }

        public DataSet retrieveDataset(string name, string paramhash, Type MyType)
        {
            // The index and the file are read under the lock, so a parallel store can't replace
            // the file after the row is found.
            lock (sIndexLock) {
                DSContent masterIndex = GetContentDataset();
                var constructor = MyType.GetConstructor(Type.EmptyTypes);
                // When no entry is found, null is returned.
                DataSet target = null;
                var finfo = FindContentRecord(masterIndex, name, paramhash);
                if (finfo != null)
                {
                    target = (DataSet)constructor.Invoke(null);
                    target.ReadXml(finfo.FileName);
                }
                return target;
            }
        }

        public FileStream retrieveStream(string name, string paramhash)
        {
            lock (sIndexLock) {
                DSContent masterIndex = GetContentDataset();
                FileStream resultStream = null;
                var finfo = FindContentRecord(masterIndex, name, paramhash);
                // Null means no entry; FileShare.Read lets other readers open the same file.
                if (finfo != null) resultStream = new FileStream(finfo.FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
                return resultStream;
            }
        }

        public void storeDataset(string name, string paramhash, DateAndVersion freshness, DataSet mydata)
        {
            string fName;
            DSContent masterIndex;
            DSContent.ContentRow finfo;
            var hits = 0;
            lock (sIndexLock) {
                masterIndex = GetContentDataset();
                // The data is written first and under the lock, so a reader never finds a row
                // whose file is not whole, and a failed write leaves the index as it was.
                fName = GenerateFileName(name);
                mydata.WriteXml(fName, XmlWriteMode.WriteSchema);
                finfo = FindContentRecord(masterIndex, name, paramhash);
                if (finfo != null) { hits = finfo.HitCount; PurgeFile(finfo.FileName); finfo.Delete(); }
                // The old file is deleted and its row removed before the new row is added, so one
                // name/hash pair never has two rows; the hit count carries over to the
                // replacement.
                masterIndex.Content.AddContentRow(name, paramhash, freshness.Timestamp, freshness.Version, fName, hits);
                PersistContent(masterIndex);
            }
        }

        public FileStream getStoreStream(string name, string paramhash, DateAndVersion freshness)
        {
            FileStream resultStream = null;
            DSContent masterIndex;
            DSContent.ContentRow finfo;
            string fname;
            var hits = 0;
            lock (sIndexLock) {
                masterIndex = GetContentDataset();
                finfo = FindContentRecord(masterIndex, name, paramhash);
                if (finfo != null) { hits = finfo.HitCount; PurgeFile(finfo.FileName); finfo.Delete(); }
                fname = GenerateFileName(name);
                // CreateNew relies on the GUID in the name to be unique; the stream is opened
                // before the row is added, so a failure here leaves the index untouched.
                resultStream = new FileStream(fname, FileMode.CreateNew, FileAccess.Write, FileShare.None);
                try
                {
                    masterIndex.Content.AddContentRow(name, paramhash, freshness.Timestamp, freshness.Version, fname, hits);
                    PersistContent(masterIndex);
                }
                catch { resultStream.Dispose(); throw; } // the caller gets no stream to close
            }
            return resultStream;
        }

        public DataSet RetrieveCacheIndex() { lock (sIndexLock) return GetContentDataset(); }

        public StringCollection ListParams(string name)
        {
            var result = new StringCollection();
            DSContent masterIndex;
            lock (sIndexLock) masterIndex = GetContentDataset();
            var view = new DataView { Table = masterIndex.Content, RowFilter = "Name = '" + EscapeFilterValue(name) + "'" };
            for (var i = 0; i < view.Count; i++) result.Add(((DSContent.ContentRow)view[i].Row).ParamHash);
            view.Dispose();
            return result;
        }

        private DSContent GetContentDataset()
        {
            var content = new DSContent();
            // An index file is created empty on first use, so later reads always find one where
            // the folder is writable. An index that is there but can't be read (locked, or cut
            // short) throws, so that no caller takes it for empty and writes an empty one over it.
            var cx = mCacheFullPath + "ContentIndex.xml";
            var indexFile = new FileInfo(cx);
            try
            {
                var dir = new DirectoryInfo(mCacheFullPath);
                if (!dir.Exists) dir.Create();
                if (!indexFile.Exists) content.WriteXml(cx);
            }
            catch { } // could be read-only location
            if (indexFile.Exists) content.ReadXml(cx);
            return content;
        }

        /// <summary>
        /// The GUID keeps file names unique even for the same name and parameter hash.
        /// </summary>
        private string GenerateFileName(string Prefix) { return mCacheFullPath + Prefix + Guid.NewGuid() + ".cache"; }

        /// <summary>
        /// Single quotes are doubled so that names containing them can be used inside DataView
        /// filter literals.
        /// </summary>
        private static string EscapeFilterValue(string value) { return value == null ? null : value.Replace("'", "''"); }

        private DSContent.ContentRow FindContentRecord(DSContent myContent, string name, string paramhash)
        {
            DSContent.ContentRow Result = null;
            // Deleted rows are left out by the row-state filter, so a row removed earlier in the
            // same operation is not found again.
            var dv = new DataView(myContent.Content, string.Format("Name = '{0}' AND ParamHash = '{1}'", EscapeFilterValue(name), EscapeFilterValue(paramhash)), null, DataViewRowState.ModifiedCurrent | DataViewRowState.Added | DataViewRowState.Unchanged);
            if (dv.Count == 0) { } // All's well ; would remain NULL
            else
            {
                // better find no more than 1 !
                System.Diagnostics.Debug.Assert(dv.Count == 1, "Duplicate cache entries found", string.Format("Expected 1 matching cache entry for [{0}]:[{1}] but found {2}.", name, paramhash, dv.Count));
                // When duplicates exist, release builds silently use the first match.
                Result = (DSContent.ContentRow)dv[0].Row;
            }
            dv.Dispose();
            return Result;
        }

        private void PurgeFile(string fname)
        {
            try
            {
                var Finfo = new FileInfo(fname);
                if (Finfo.Exists) Finfo.Delete();
            }
            catch { } // Maybe, the file is in use by someone else... no much to do here. Leave the file and hope for the best.
        }

        private void DeleteMeetingCriteria(DSContent myContent, string Criteria)
        {
            var view = new DataView { Table = myContent.Content, RowFilter = Criteria };
            // Rows are deleted from the end, because deleting a row drops it from the view and
            // shifts the later indexes.
            for (var i = view.Count - 1; i >= 0; i--)
            {
                var fname = ((DSContent.ContentRow)view[i].Row).FileName;
                PurgeFile(fname);
                view[i].Row.Delete();
            }
            view.Dispose();
        }

        private void PersistContent(DSContent myContent)
        {
            try // this might fail, leaving the files unreferenced in the cache index
            {
                var cx = mCacheFullPath + "ContentIndex.xml";
                // AcceptChanges makes deleted rows final, so they are not written back to the
                // index file.
                myContent.AcceptChanges();
                myContent.WriteXml(cx);
            }
            finally { } // If this fails... the cache is broken. Unless someone else tried to purge it.
        }
    }
}
