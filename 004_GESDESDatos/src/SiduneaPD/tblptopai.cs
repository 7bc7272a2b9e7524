/*
 * Maps the tblptopai entity to an EntityObject with a required string key, CVEPTOPAI, and one
 * nullable string, DESPTOPAI. Each setter notifies the change tracker before and after writing its
 * field. Createtblptopai sets just the key.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tblptopai")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblptopai : EntityObject
    {
        /// <summary>
        /// A null argument fails in the key setter's SetValidValue call, so no instance is returned
        /// in that case.
        /// </summary>
        public static tblptopai Createtblptopai(string cVEPTOPAI)
        {
            tblptopai tblptopai = new tblptopai();
            tblptopai.CVEPTOPAI = cVEPTOPAI;
            return tblptopai;
        }

        private string _CVEPTOPAI;
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public string CVEPTOPAI
        {
            get
            {
                return _CVEPTOPAI;
            }
            set
            {
                // Returns silently when the value is unchanged. DESPTOPAI has no such guard.
                if (_CVEPTOPAI != value)
                {
                    this.ReportPropertyChanging("CVEPTOPAI");
                    _CVEPTOPAI = StructuralObject.SetValidValue(value, false);
                    this.ReportPropertyChanged("CVEPTOPAI");
                }
            }
        }

        private string _DESPTOPAI;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=true)]
        [DataMemberAttribute()]
        public string DESPTOPAI
        {
            get
            {
                return _DESPTOPAI;
            }
            set
            {
                this.ReportPropertyChanging("DESPTOPAI");
                // Nullable column: SetValidValue with true stores null without error.
                _DESPTOPAI = StructuralObject.SetValidValue(value, true);
                this.ReportPropertyChanged("DESPTOPAI");
            }
        }
    }
}
