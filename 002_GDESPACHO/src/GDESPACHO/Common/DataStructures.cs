/*
 * Defines the types the WCF contracts exchange: plain data contracts, a generic table built from
 * nested lists, the connection request/response record, a streamed upload message, server info,
 * file listing entries, event arguments carrying a virtual path, and a virtual machine check. Data
 * contract types put only DataMember members on the wire, the [Serializable] classes are
 * serialized by their fields, and ServerInfo carries no serialization attribute.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.IO;
using COM.Tools.VMDetect;

namespace GDESPACHO.Common
{
    [DataContract]
    public class Importador
    {
        [DataMember]
        public int IdImportador;
        [DataMember]
        public string Nombre;
        [DataMember]
        public string Direccion1;
        [DataMember]
        public string Direccion2;
    }

    [DataContract]
    public class Cliente
    {
        [DataMember]
        public int IdCliente;
        [DataMember]
        public string Nombre;
        [DataMember]
        public DateTime FechaNacimiento;
    }


    /// <summary>
    /// The explicit Name pins the contract name to TableField, so renaming the class would not
    /// change the name used on the wire.
    /// </summary>
    [DataContract(Name = "TableField")]
    public class TableField
    {
        [DataMember]
        public string FieldName { get; set; }

        [DataMember]
        public string FieldType { get; set; }

        [DataMember]
        public string FieldValue { get; set; }
    }

    /// <summary>
    /// Serialized as a list of TableField items, so one row is a sequence of name, type and value
    /// entries, all kept as strings whatever FieldType says.
    /// </summary>
    [CollectionDataContract]
    public class TableRow : List<TableField>
    {

    }

    /// <summary>
    /// A table as a list of rows; neither collection class adds members, they exist to be
    /// serialized as collection contracts.
    /// </summary>
    [CollectionDataContract]
    public class TableRows : List<TableRow>
    {

    }

    [DataContract]
    public class PartidaArancelaria
    {
        [DataMember]
        public string Codigo;
        [DataMember]
        public string Unidad;
        
    }

    [DataContract]
    public class ReglaSidunea
    {
        [DataMember]
        public string IdRegla;
        [DataMember]
        public string Regla;
    }

    public class FileEventArgs : EventArgs
    {
        /// <summary>
        /// Read-only, because the path is set only through the constructor and handlers receive a
        /// fixed value.
        /// </summary>
        public string VirtualPath
        {
            get { return _VirtualPath; }
        }
        // Private
        private string _VirtualPath = null;
        // Class constructor
        public FileEventArgs(string vPath)
        {
            _VirtualPath = vPath;
        }
    }

    /// <summary>
    /// With a Stream body member, WCF sends the stream as the entire body, which is why the path
    /// travels as a header.
    /// </summary>
    [System.ServiceModel.MessageContract]
    public class FileUploadMessage
    {
        /// <summary>
        /// MustUnderstand makes the receiver fault the message if it does not process this header.
        /// </summary>
        [System.ServiceModel.MessageHeader(MustUnderstand = true)]
        public string VirtualPath { get; set; }

        [System.ServiceModel.MessageBodyMember(Order = 1)]
        public System.IO.Stream DataStream { get; set; }
    }

    /// <summary>
    /// The private fields carry no DataMember, so only the marked properties go on the wire; a new
    /// property without the attribute would be silently left out.
    /// </summary>
    [DataContract]
    public class DataContractConexion
    {
        /// <summary>
        /// A byte, so request codes are limited to 0 through 255.
        /// </summary>
        private byte solicitud;
        //Cliente
        private string clieID;
        private string clieNroSerie;
        private string clieEquipo;
        private string clieIP;
        private string clieUsuario;
        private string clieSoftware;
        private string clieSoftVersion;
        //Servicio
        private string servSoftware;
        private string servSoftVersion;
        private string servID;
        private string servIP;
        //Autorizar Acceso
        private string cliePassword;
        private bool clieAcceso;
        //Resultado
        private string resultado;
        //String Encriptado
        private string clieAutorizacion;

        [DataMember]
        public byte Solicitud
        {
            get { return solicitud; }
            set { solicitud = value; }
        }
        //Cliente
        [DataMember]
        public string ClieID
        {
            get { return clieID; }
            set { clieID = value; }
        }

        [DataMember]
        public string ClieNroSerie
        {
            get { return clieNroSerie; }
            set { clieNroSerie = value; }
        }
        [DataMember]
        public string ClieEquipo
        {
            get { return clieEquipo; }
            set { clieEquipo = value; }
        }
        [DataMember]
        public string ClieIP
        {
            get { return clieIP; }
            set { clieIP = value; }
        }
        [DataMember]
        public string ClieUsuario
        {
            get { return clieUsuario; }
            set { clieUsuario = value; }
        }
        [DataMember]
        public string ClieSoftware
        {
            get { return clieSoftware; }
            set { clieSoftware = value; }
        }
        [DataMember]
        public string ClieSoftVersion
        {
            get { return clieSoftVersion; }
            set { clieSoftVersion = value; }
        }
        //Servicio
        [DataMember]
        public string ServSoftware
        {
            get { return servSoftware; }
            set { servSoftware = value; }
        }
        [DataMember]
        public string ServSoftVersion
        {
            get { return servSoftVersion; }
            set { servSoftVersion = value; }
        }
        [DataMember]
        public string ServID
        {
            get { return servID; }
            set { servID = value; }
        }
        [DataMember]
        public string ServIP
        {
            get { return servIP; }
            set { servIP = value; }
        }
        //Autorizar
        [DataMember]
        public string CliePassword
        {
            get { return cliePassword; }
            set { cliePassword = value; }
        }

        [DataMember]
        public bool ClieAcceso
        {
            get { return clieAcceso; }
            set { clieAcceso = value; }
        }
        //Resultado
        [DataMember]
        public string Resultado
        {
            get { return resultado; }
            set { resultado = value; }
        }

        [DataMember]
        public string ClieAutorizacion
        {
            get { return clieAutorizacion; }
            set { clieAutorizacion = value; }
        }
    }

    /// <summary>
    /// With no DataContract or Serializable attribute, DataContractSerializer includes its public
    /// read/write properties by default.
    /// </summary>
    public class ServerInfo
    {
        public DateTime DateTime { get; set; }

        public string XmlKey { get; set; }
    }

    public class Equipo
    {
        /// <summary>
        /// Returns true when VMDetect reports VMware or Virtual PC; any other host, including other
        /// virtual machines it does not flag, gives false.
        /// </summary>
        public static bool EsVirtual()
        {
            if (VMDetect.IsInsideVMWare || VMDetect.IsInsideVPC)
                return true;
            return false;
        }
    }

    /// <summary>
    /// Returned in arrays by IFileRepositoryService.List, pairing a virtual path with a size held
    /// in a long.
    /// </summary>
    [Serializable]
    public class StorageFileInfo
    {
        public string VirtualPath { get; set; }
        public long Size { get; set; }

    }

    [Serializable]
    public class StorageClienteInfo
    {
        public string id { get; set; }
        public string nombre { get; set; }
        public DateTime fecNacimiento { get; set; }

    }

}
