/*
 * Checks the shared contracts and helpers without running a service. It covers operation counts
 * and options of the WCF service contracts, round trips through DataContractSerializer and
 * BinaryFormatter, StreamExtensions.CopyTo, virtual machine detection from DMI files, and null
 * handling in the entity factories. PorContrato and PorCampos write a value to a memory stream and
 * read a new object back, so each assertion checks a copy, not the original.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.ServiceModel;
using System.ServiceModel.Description;
using GDESPACHO.Common;
using GESDES.Datos.SiduneaPD;
using VeldeDor.Communications;
using Xunit;

namespace Backend.Tests
{
    public class ContractsTests
    {
        [Fact]
        public void ServiceContractsDescribeAllTheirOperations()
        {
            var contratos = new[] { typeof(IDatosDAVService), typeof(IServerInfoService), typeof(IGESDESService), typeof(IFileRepositoryService), typeof(ISiduneaService), typeof(IChatService) };
            // The expected counts pair by position with the contract array, so adding or removing
            // an operation on one interface changes its number here.
            Assert.Equal(new[] { 2, 1, 23, 4, 16, 5 }, contratos.Select(c => ContractDescription.GetContract(c).Operations.Count));
            var chat = ContractDescription.GetContract(typeof(IChatService));
            // The chat contract requires a session and names IChatCallbackContract as the callback
            // type through which the server calls its clients.
            Assert.Equal(SessionMode.Required, chat.SessionMode);
            Assert.Equal(typeof(IChatCallbackContract), chat.CallbackContractType);
            var put = ContractDescription.GetContract(typeof(IFileRepositoryService)).Operations.Find("PutFile");
            // The first message of PutFile is typed as FileUploadMessage. WCF does this when the
            // operation takes that message contract as its single parameter instead of wrapping
            // separate parameters.
            Assert.Equal(typeof(FileUploadMessage), put.Messages[0].MessageType);
        }

        private static T PorContrato<T>(T valor)
        {
            var serializador = new DataContractSerializer(typeof(T));
            var flujo = new MemoryStream();
            serializador.WriteObject(flujo, valor);
            // ReadObject starts at the current position, which after writing is the end of the
            // stream, so rewinding is required.
            flujo.Position = 0;
            return (T)serializador.ReadObject(flujo);
        }

        private static T PorCampos<T>(T valor)
        {
            var flujo = new MemoryStream();
            // BinaryFormatter copies serializable fields, so these types are checked by field and
            // not by data contract.
            new BinaryFormatter().Serialize(flujo, valor);
            flujo.Position = 0;
            return (T)new BinaryFormatter().Deserialize(flujo);
        }

        [Fact]
        public void DataContractsCrossTheWireWithTheirValues()
        {
            var conexion = PorContrato(new DataContractConexion { Solicitud = 3, ClieID = "c1", ClieAcceso = true, Resultado = "ok" });
            // Solicitud comes back as a byte, and Assert.Equal on boxed objects compares type as
            // well as value, so the expected 3 is cast to byte.
            Assert.Equal(new object[] { (byte)3, "c1", true, "ok" }, new object[] { conexion.Solicitud, conexion.ClieID, conexion.ClieAcceso, conexion.Resultado });
            var filas = PorContrato(new TableRows { new TableRow { new TableField { FieldName = "NIT", FieldType = "string", FieldValue = "1020" } } });
            Assert.Equal("NIT string 1020", string.Join(" ", filas[0][0].FieldName, filas[0][0].FieldType, filas[0][0].FieldValue));
            var importador = tblimpdui.Createtblimpdui("45678");
            importador.NOMENTIMP = "Importadora Andina";
            importador = PorContrato(importador);
            Assert.Equal("45678 Importadora Andina", importador.NITENTIMP + " " + importador.NOMENTIMP);

            var archivo = PorCampos(new StorageFileInfo { VirtualPath = "docs/dui.pdf", Size = 5 });
            Assert.Equal("docs/dui.pdf 5", archivo.VirtualPath + " " + archivo.Size);
            var cliente = PorCampos(new StorageClienteInfo { id = "1", nombre = "Ana", fecNacimiento = new DateTime(2000, 1, 2) });
            Assert.Equal(new object[] { "1", "Ana", new DateTime(2000, 1, 2) }, new object[] { cliente.id, cliente.nombre, cliente.fecNacimiento });
        }

        [Fact]
        public void CopyToCopiesAStreamOfSeveralBuffers()
        {
            // Casting i*7 to byte wraps past 255, for example i = 37 gives 259 and then 3. The
            // varied pattern makes a chunk copied out of place show up.
            var datos = Enumerable.Range(0, 5000).Select(i => (byte)(i * 7)).ToArray();
            var copia = new MemoryStream();
            StreamExtensions.CopyTo(new MemoryStream(datos), copia);
            Assert.Equal(datos, copia.ToArray());
        }

        [Fact]
        public void VirtualMachineIsToldByTheDmiVendor()
        {
            var dmi = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName;
            // Pointing VMDETECT_DMI_DIR at an empty folder makes detection read only the files
            // this test writes. With no files, the machine counts as physical.
            Environment.SetEnvironmentVariable("VMDETECT_DMI_DIR", dmi);
            try
            {
                Assert.False(Equipo.EsVirtual());
                File.WriteAllText(Path.Combine(dmi, "sys_vendor"), "VMware, Inc.\n");
                Assert.True(Equipo.EsVirtual());
                File.WriteAllText(Path.Combine(dmi, "sys_vendor"), "Microsoft Corporation\n");
                Assert.False(Equipo.EsVirtual());
                // A Microsoft vendor counts as virtual only together with the product name
                // "Virtual Machine". The same product name under a Dell vendor does not.
                File.WriteAllText(Path.Combine(dmi, "product_name"), "Virtual Machine\n");
                Assert.True(Equipo.EsVirtual());
                File.WriteAllText(Path.Combine(dmi, "sys_vendor"), "Dell Inc.\n");
                Assert.False(Equipo.EsVirtual());
            }
            finally
            {
                // Clearing the variable and deleting the folder lets later tests in the same
                // process read the real DMI data.
                Environment.SetEnvironmentVariable("VMDETECT_DMI_DIR", null);
                Directory.Delete(dmi, true);
            }
        }

        [Fact]
        public void EntitiesRejectNullOnlyInNonNullableColumns()
        {
            // The factory methods throw ConstraintException for null in a non-nullable column. A
            // nullable property such as DESENTDOC accepts null after creation.
            Assert.Throws<ConstraintException>(() => tblregext.Createtblregext("1", null, "r"));
            Assert.Throws<ConstraintException>(() => tblregsid.Createtblregsid("1", "d", null));
            var documento = tblentdoc.Createtblentdoc("1");
            documento.DESENTDOC = null;
            Assert.Null(documento.DESENTDOC);
        }
    }
}
