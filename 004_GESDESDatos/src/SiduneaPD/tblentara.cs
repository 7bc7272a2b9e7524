using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tblentara")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblentara : EntityObject
    {
    }
}
