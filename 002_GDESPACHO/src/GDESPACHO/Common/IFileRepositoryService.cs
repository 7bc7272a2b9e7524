/*
 * WCF contract for a store addressed by virtual paths: reads return a Stream, uploads arrive as
 * FileUploadMessage, and List returns StorageFileInfo entries.
 */
using System.Collections.Generic;
using System.ServiceModel;

//Manejo de Archivos IN/OUT
using System.IO;

namespace GDESPACHO.Common
{
    [ServiceContract]
    public interface IFileRepositoryService
    {
        [OperationContract]
        Stream GetFile(string virtualPath);

        [OperationContract]
        void PutFile(FileUploadMessage msg);

        [OperationContract]
        void DeleteFile(string virtualPath);

        [OperationContract]
        StorageFileInfo[] List(string virtualPath);
    }
}
