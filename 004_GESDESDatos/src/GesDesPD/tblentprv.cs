using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.GesDesPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdgesdesModel", Name="tblentprv")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblentprv : EntityObject
    {
    }
}
