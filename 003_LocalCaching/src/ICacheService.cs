using System;
using System.Collections.Specialized;
using System.Data;
using System.IO;

namespace LocalCaching
{
    /// <summary>External service definition for the file caching module.</summary>
    public interface ICacheService
    {
        /// <summary>Extract Date and version of a cached entry, or nothing.</summary>
        DateAndVersion getDateAndVersion(string name, string paramhash);

        /// <summary>Extract a cached Dataset (XML retrieval) by name & parameters, or Nothing</summary>
        DataSet retrieveDataset(string name, string paramhash, Type MyType);

        /// <summary>Extract a Filestream on a cached entry by name & parameters, or Nothing</summary>
        FileStream retrieveStream(string name, string paramhash);

        /// <summary>Post a pre-formed Dataset for caching purposes. This function sets a new date/version.</summary>
        void storeDataset(string name, string paramhash, DateAndVersion freshness, DataSet mydata);

        /// <summary>Post a new Filestream to the cache. The caller MUST close the stream. This function sets a new date/version.</summary>
        FileStream getStoreStream(string name, string paramhash, DateAndVersion freshness);

        /// <summary>Clear the entire cache content, deleting all files.</summary>
        void clearCache();

        /// <summary>Clear cache entries older than a given date-stamp</summary>
        void clearCache(DateTime minbirth);

        /// <summary>Clear all occurrences of a given content (usually after someone said "I added something")</summary>
        void clearCache(string name);

        /// <summary>Clear all occurrences of a given content but one where the version is "good"</summary>
        void clearCache(string name, string GoodVersion);

        /// <summary>Precisely un-store cache content of a given name/parameter hash.</summary>
        void unStoreCache(string name, string paramhash);

        /// <summary>Returns an indexing dataset so that you can look at what the cache is caching.</summary>
        DataSet RetrieveCacheIndex();

        /// <summary>Returns all parameters for a given cache name.</summary>
        StringCollection ListParams(string name);
    }
}
