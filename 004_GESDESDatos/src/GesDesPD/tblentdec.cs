using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.GesDesPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdgesdesModel", Name="tblentdec")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblentdec : EntityObject
    {
    }
}
