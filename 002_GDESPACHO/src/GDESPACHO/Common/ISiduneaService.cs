/*
 * Declares a WCF service contract for client records (list, insert, modify, delete by id), lookups
 * of importers, ports, goods locations, tariff items and documents, an exchange rate for a date,
 * and two lists of rules.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel;
using GESDES.Datos.SiduneaPD;

namespace GDESPACHO.Common
{
    /// <summary>
    /// Only members marked OperationContract become callable operations, and their parameter and
    /// return types must be serializable by WCF.
    /// </summary>
    [ServiceContract]
    public interface ISiduneaService
    {
        [OperationContract]
        List<Cliente> ObtenerClientes();

        [OperationContract]
        void InsertarCliente(Cliente c);

        [OperationContract]
        void ModificarCliente(Cliente c);

        [OperationContract]
        void EliminarCliente(int id);

        /// <summary>
        /// Both the argument and the result are string-keyed maps, which WCF serializes as
        /// key-value collections.
        /// </summary>
        [OperationContract]
        Dictionary<string, string> VerificarPartidas(Dictionary<string, string> partidas);

        [OperationContract]
        tblimpdui BuscarImportador(string numDocumento);

        [OperationContract]
        Boolean ExistePuerto(string puerto);

        [OperationContract]
        Boolean ExisteLocMercancia(string localizacion);

        [OperationContract]
        List<tbllocmer> BuscarLocMercancia(string localizacion, Boolean esDeposito);

        [OperationContract]
        List<tblentara> BuscarPartida(string numPartida);

        [OperationContract]
        List<tblentara> BuscarDescPartida(string descArancel);

        [OperationContract]
        List<tblptopai> BuscarPuerto(string descPuerto);

        [OperationContract]
        List<tblentdoc> BuscarDocumento(string descPuerto);

        /// <summary>
        /// Returns a Double, so callers get a binary floating-point rate rather than a decimal.
        /// </summary>
        [OperationContract]
        Double TasaCambio(DateTime fecha);

        /// <summary>
        /// Both rule operations return lists of the same ReglaSidunea type.
        /// </summary>
        [OperationContract]
        List<ReglaSidunea> ObtenerReglasSidunea();

        [OperationContract]
        List<ReglaSidunea> ObtenerReglasRegExt();
    }
}
