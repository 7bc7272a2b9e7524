/*
 * Declares a handler type for FileEventArgs events and enums of compression, encoding and
 * encryption options, each starting at 0.
 */
namespace GDESPACHO.Common
{
    public delegate void FileEventHandler(object sender, FileEventArgs e);

    public enum ContentCompressionType
    {
        None,
        GZip
    }

    public enum ContentEncodingType
    {
        Text,
        Binary
    }

    public enum ContentEncryptionType
    {
        None,
        Credentials,
        All
    }

}
