/*
 * Maps one row of the tblentdoc entity in the bdasiduneaModel model onto an Entity Framework
 * EntityObject: a required string key, CVEENTDOC, plus six nullable string columns. Every setter
 * wraps its field write in ReportPropertyChanging and ReportPropertyChanged, so the ObjectContext
 * change tracker sees the value before and after the write and marks the column modified. The
 * static factory fills only the key, so the other six properties start as null until assigned.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tblentdoc")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblentdoc : EntityObject
    {
        /// <summary>
        /// Takes only the key because it is the one column mapped as non-nullable. A null argument
        /// makes the key setter's SetValidValue call throw, so this method never hands back an
        /// entity with a null key.
        /// </summary>
        public static tblentdoc Createtblentdoc(string cVEENTDOC)
        {
            tblentdoc tblentdoc = new tblentdoc();
            tblentdoc.CVEENTDOC = cVEENTDOC;
            return tblentdoc;
        }

        private string _CVEENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public string CVEENTDOC
        {
            get
            {
                return _CVEENTDOC;
            }
            set
            {
                // Assigning a value equal to the current key returns without any notification. The
                // non-key setters below have no such check and report a change on every
                // assignment, even an identical one.
                if (_CVEENTDOC != value)
                {
                    this.ReportPropertyChanging("CVEENTDOC");
                    // Passing false makes SetValidValue reject null, which enforces the
                    // IsNullable=false mapping declared on this property.
                    _CVEENTDOC = StructuralObject.SetValidValue(value, false);
                    this.ReportPropertyChanged("CVEENTDOC");
                }
            }
        }

        private string _DESENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string DESENTDOC
        {
            get
            {
                return _DESENTDOC;
            }
            set
            {
                // The changing notice is raised before the field is overwritten and the changed
                // notice after it. This order lets the tracker read the old value before the
                // write.
                this.ReportPropertyChanging("DESENTDOC");
                // Passing true lets null through, matching IsNullable=true, so clearing this
                // column is allowed.
                _DESENTDOC = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("DESENTDOC");
            }
        }

        private string _REFENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string REFENTDOC
        {
            get
            {
                return _REFENTDOC;
            }
            set
            {
                this.ReportPropertyChanging("REFENTDOC");
                _REFENTDOC = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("REFENTDOC");
            }
        }

        /// <summary>
        /// Held as a plain string. The setter does no format or range check, so any text assigned
        /// here is tracked and saved as given.
        /// </summary>
        private string _FECENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string FECENTDOC
        {
            get
            {
                return _FECENTDOC;
            }
            set
            {
                this.ReportPropertyChanging("FECENTDOC");
                _FECENTDOC = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("FECENTDOC");
            }
        }

        /// <summary>
        /// Also typed string. No numeric parsing or validation happens in this class.
        /// </summary>
        private string _IMPENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string IMPENTDOC
        {
            get
            {
                return _IMPENTDOC;
            }
            set
            {
                this.ReportPropertyChanging("IMPENTDOC");
                _IMPENTDOC = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("IMPENTDOC");
            }
        }

        private string _CTLENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string CTLENTDOC
        {
            get
            {
                return _CTLENTDOC;
            }
            set
            {
                this.ReportPropertyChanging("CTLENTDOC");
                _CTLENTDOC = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("CTLENTDOC");
            }
        }

        /// <summary>
        /// Last of the six nullable columns. It follows the same unconditional notify, write,
        /// notify pattern as the others.
        /// </summary>
        private string _EMIENTDOC;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string EMIENTDOC
        {
            get
            {
                return _EMIENTDOC;
            }
            set
            {
                this.ReportPropertyChanging("EMIENTDOC");
                _EMIENTDOC = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("EMIENTDOC");
            }
        }
    }
}
