/*
 * Maps the tblregext entity to an EntityObject with three columns, all declared non-nullable: the
 * key CVEREGEXT plus DESREGEXT and REGREGEXT. Each setter passes false to SetValidValue, so
 * assigning null to any of them throws. The factory takes all three values and sets each one
 * through its setter, so an object it returns has no null column.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tblregext")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblregext : EntityObject
    {
        /// <summary>
        /// All three parameters are required. The first null one stops creation with an exception
        /// from its setter, and properties assigned before it stay set on the discarded instance.
        /// </summary>
        public static tblregext Createtblregext(string cVEREGEXT, string dESREGEXT, string rEGREGEXT)
        {
            tblregext tblregext = new tblregext();
            tblregext.CVEREGEXT = cVEREGEXT;
            tblregext.DESREGEXT = dESREGEXT;
            tblregext.REGREGEXT = rEGREGEXT;
            return tblregext;
        }

        private string _CVEREGEXT;
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public string CVEREGEXT
        {
            get
            {
                return _CVEREGEXT;
            }
            set
            {
                // Only the key setter compares before notifying. Reassigning an equal key raises
                // no events.
                if (_CVEREGEXT != value)
                {
                    this.ReportPropertyChanging("CVEREGEXT");
                    _CVEREGEXT = StructuralObject.SetValidValue(value, false);
                    this.ReportPropertyChanged("CVEREGEXT");
                }
            }
        }

        private string _DESREGEXT;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public string DESREGEXT
        {
            get
            {
                return _DESREGEXT;
            }
            set
            {
                this.ReportPropertyChanging("DESREGEXT");
                // Although this column is not a key, it is still non-nullable, so null is rejected
                // here. Unlike the key setter, there is no equality check, and a change is
                // reported on every assignment.
                _DESREGEXT = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("DESREGEXT");
            }
        }

        private string _REGREGEXT;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public string REGREGEXT
        {
            get
            {
                return _REGREGEXT;
            }
            set
            {
                this.ReportPropertyChanging("REGREGEXT");
                // Same rule as DESREGEXT: null throws, and any non-null value is tracked as a
                // change.
                _REGREGEXT = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("REGREGEXT");
            }
        }
    }
}
