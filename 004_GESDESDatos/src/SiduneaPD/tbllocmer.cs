/*
 * Wraps the two-column tblloc mer entity, a required key CVELOCMER and a nullable DESLOCMER, as an
 * Entity Framework EntityObject. Both setters report changes to the ObjectContext around the field
 * write, and the factory fills only the key.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tbllocmer")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tbllocmer : EntityObject
    {
        public static tbllocmer Createtbllocmer(string cVELOCMER)
        {
            tbllocmer tbllocmer = new tbllocmer();
            tbllocmer.CVELOCMER = cVELOCMER;
            return tbllocmer;
        }

        private string _CVELOCMER;
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public string CVELOCMER
        {
            get
            {
                return _CVELOCMER;
            }
            set
            {
                // Repeating the current key is a no-op with no notifications. The DESLOCMER setter
                // reports on every assignment.
                if (_CVELOCMER != value)
                {
                    this.ReportPropertyChanging("CVELOCMER");
                    // False forbids null, so a null key throws here.
                    _CVELOCMER = StructuralObject.SetValidValue(value, false);
                    this.ReportPropertyChanged("CVELOCMER");
                }
            }
        }

        private string _DESLOCMER;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string DESLOCMER
        {
            get
            {
                return _DESLOCMER;
            }
            set
            {
                this.ReportPropertyChanging("DESLOCMER");
                // True accepts null, so the description can be cleared.
                _DESLOCMER = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("DESLOCMER");
            }
        }
    }
}
