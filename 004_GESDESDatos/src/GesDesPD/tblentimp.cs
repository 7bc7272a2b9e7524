using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.GesDesPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdgesdesModel", Name="tblentimp")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblentimp : EntityObject
    {
    }
}
