/*
 * Represents the tblregsid entity as an EntityObject whose three string columns, the key CVEREGSID
 * plus DESREGSID and DEFREGSID, are all mapped non-nullable. Setters reject null through
 * SetValidValue with false and notify the ObjectContext around each write. Createtblregsid fills
 * every column, so a returned instance already satisfies the not-null rules.
 */
using System;
using System.Data.Objects.DataClasses;
using System.Runtime.Serialization;

namespace GESDES.Datos.SiduneaPD
{
    [EdmEntityTypeAttribute(NamespaceName="bdasiduneaModel", Name="tblregsid")]
    [Serializable()]
    [DataContractAttribute(IsReference=true)]
    public partial class tblregsid : EntityObject
    {
        /// <summary>
        /// Assigns the key first, then DESREGSID and DEFREGSID. A null in any argument throws from
        /// that property's setter before the method returns.
        /// </summary>
        public static tblregsid Createtblregsid(string cVEREGSID, string dESREGSID, string dEFREGSID)
        {
            tblregsid tblregsid = new tblregsid();
            tblregsid.CVEREGSID = cVEREGSID;
            tblregsid.DESREGSID = dESREGSID;
            tblregsid.DEFREGSID = dEFREGSID;
            return tblregsid;
        }

        private string _CVEREGSID;
        [EdmScalarPropertyAttribute(EntityKeyProperty=true, IsNullable=false)]
        [DataMemberAttribute()]
        public string CVEREGSID
        {
            get
            {
                return _CVEREGSID;
            }
            set
            {
                // The guard makes assigning an unchanged key silent. The other two setters always
                // notify.
                if (_CVEREGSID != value)
                {
                    this.ReportPropertyChanging("CVEREGSID");
                    _CVEREGSID = StructuralObject.SetValidValue(value, false);
                    this.ReportPropertyChanged("CVEREGSID");
                }
            }
        }

        private string _DESREGSID;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public string DESREGSID
        {
            get
            {
                return _DESREGSID;
            }
            set
            {
                this.ReportPropertyChanging("DESREGSID");
                // False means null is refused even though this is not a key column, matching
                // IsNullable=false in the attribute.
                _DESREGSID = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("DESREGSID");
            }
        }

        private string _DEFREGSID;
        [EdmScalarPropertyAttribute(EntityKeyProperty=false, IsNullable=false)]
        [DataMemberAttribute()]
        public string DEFREGSID
        {
            get
            {
                return _DEFREGSID;
            }
            set
            {
                this.ReportPropertyChanging("DEFREGSID");
                // Final required column. It follows the same notify, validate, notify order, so
                // the tracker records every assignment.
                _DEFREGSID = StructuralObject.SetValidValue(value, false);
                this.ReportPropertyChanged("DEFREGSID");
            }
        }
    }
}
