/*
 * Declares three WCF service contracts. Two operations map models to string arrays, and one
 * returns a ServerInfo. The largest contract exchanges connection data, checks update timestamps,
 * and lists, inserts, modifies, deletes and searches records of the GESDES.Datos.GesDesPD types.
 * The interfaces fix only operation shapes, and the serializable types come from DataStructures.cs
 * or that namespace.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using GESDES.Datos.GesDesPD;

namespace GDESPACHO.Common
{
    [ServiceContract]
    public interface IDatosDAVService
    {
        /// <summary>
        /// Batch form taking an array of models, while the operation below takes a single model;
        /// both return string arrays.
        /// </summary>
        [OperationContract]
        string[] GetPartidaModelo(string[] modelos);
        [OperationContract]
        string[] GetPartidasModelo(string modelo);
    }

    [ServiceContract]
    public interface IServerInfoService
    {
        [OperationContract]
        ServerInfo GetServerInfo();
    }

    [ServiceContract]
    public interface IGESDESService
    {
        /// <summary>
        /// The same DataContractConexion type travels both ways, so the reply can carry server-side
        /// members such as ServIP or Resultado alongside the request's client members.
        /// </summary>
        [OperationContract]
        DataContractConexion DatosServidor(DataContractConexion dataContractValor);
        [OperationContract]
        bool actuaTabla(DateTime dtRecuperado, string tabla);
        [OperationContract]
        DateTime fechaActualizacion(string objeto);
        [OperationContract]
        List<tblentimp> ObtenerImportadores();
        /// <summary>
        /// Unlike the other Insert operations, which return long, this one returns bool, and its
        /// delete takes a string id rather than an int.
        /// </summary>
        [OperationContract]
        bool InsertarImportador(tblentimp c);
        [OperationContract]
        bool ModificarImportador(tblentimp c);
        [OperationContract]
        bool EliminarImportador(string id);
        [OperationContract]
        List<tblentprv> ObtenerProveedores();
        [OperationContract]
        long InsertarProveedor(tblentprv p);
        [OperationContract]
        bool ModificarProveedor(tblentprv p);
        [OperationContract]
        bool EliminarProveedor(int id);
        [OperationContract]
        List<formulario> ObtenerFormularios();
        [OperationContract]
        long InsertarFormulario(formulario p);
        [OperationContract]
        bool ModificarFormulario(formulario p);
        [OperationContract]
        bool EliminarFormulario(int id);
        [OperationContract]
        List<formulario> BuscarFormulario(string numReferencia, int tipo);
        [OperationContract]
        formulario RecuperarFormulario(int idFormulario);
        [OperationContract]
        string GetDeclarante();
        [OperationContract]
        string GetDptoDestino();
        [OperationContract]
        List<tblentdec> ObtenerDeclarantes();
        [OperationContract]
        long InsertarDeclarante(tblentdec p);
        [OperationContract]
        bool ModificarDeclarante(tblentdec p);
        [OperationContract]
        bool EliminarDeclarante(int id);
    }
}
