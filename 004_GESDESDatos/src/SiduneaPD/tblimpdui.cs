/*
 * Represents one row of the tblimpdui entity as a change-tracked EntityObject. It is keyed by the
 * required string NITENTIMP and carries five optional string columns. Setters announce each write
 * to the ObjectContext through ReportPropertyChanging and ReportPropertyChanged, and the factory
 * sets only the key.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tblimpdui")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblimpdui : EntityObject
    {
        /// <summary>
        /// Builds a detached instance with just the required key filled. Passing null throws from
        /// the key setter's SetValidValue check, and every other column stays null.
        /// </summary>
        public static tblimpdui Createtblimpdui(string nITENTIMP)
        {
            tblimpdui tblimpdui = new tblimpdui();
            tblimpdui.NITENTIMP = nITENTIMP;
            return tblimpdui;
        }

        private string _NITENTIMP;
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public string NITENTIMP
        {
            get
            {
                return _NITENTIMP;
            }
            set
            {
                // The equality guard suppresses notifications when the same key is assigned again.
                // Only the key setter has this guard.
                if (_NITENTIMP != value)
                {
                    this.ReportPropertyChanging("NITENTIMP");
                    // With false as the nullability flag, a null key is rejected here rather than
                    // at save time.
                    _NITENTIMP = StructuralObject.SetValidValue(value, false);
                    this.ReportPropertyChanged("NITENTIMP");
                }
            }
        }

        private string _NOMENTIMP;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string NOMENTIMP
        {
            get
            {
                return _NOMENTIMP;
            }
            set
            {
                // Reports a change even when the new value equals the old one, because there is no
                // comparison before the notification.
                this.ReportPropertyChanging("NOMENTIMP");
                _NOMENTIMP = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("NOMENTIMP");
            }
        }

        /// <summary>
        /// DI1ENTIMP and DI2ENTIMP are independent nullable columns. Writing one never touches the
        /// other.
        /// </summary>
        private string _DI1ENTIMP;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string DI1ENTIMP
        {
            get
            {
                return _DI1ENTIMP;
            }
            set
            {
                this.ReportPropertyChanging("DI1ENTIMP");
                // True permits null, consistent with IsNullable=true on the mapping attribute.
                _DI1ENTIMP = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("DI1ENTIMP");
            }
        }

        private string _DI2ENTIMP;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string DI2ENTIMP
        {
            get
            {
                return _DI2ENTIMP;
            }
            set
            {
                this.ReportPropertyChanging("DI2ENTIMP");
                _DI2ENTIMP = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("DI2ENTIMP");
            }
        }

        private string _CIUENTIMP;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string CIUENTIMP
        {
            get
            {
                return _CIUENTIMP;
            }
            set
            {
                this.ReportPropertyChanging("CIUENTIMP");
                _CIUENTIMP = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("CIUENTIMP");
            }
        }

        /// <summary>
        /// Plain nullable string. No format is enforced in this class.
        /// </summary>
        private string _IDEENTIMP;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string IDEENTIMP
        {
            get
            {
                return _IDEENTIMP;
            }
            set
            {
                this.ReportPropertyChanging("IDEENTIMP");
                _IDEENTIMP = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("IDEENTIMP");
            }
        }
    }
}
