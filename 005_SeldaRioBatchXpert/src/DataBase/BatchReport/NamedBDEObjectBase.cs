/*
 * Adds a language-dependent Name to report objects, read from the row's TEXT_0, TEXT_1 or TEXT_2
 * column depending on BDE.LanguageID. ToString returns that name.
 */
using System.Data;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchReport
{
    [ComVisible(false)]

    public abstract class NamedBDEObjectBase<ParentType> : BDEObjectBase<ParentType> where ParentType : class
    { 
        public virtual string Name
        {
            get
            {
                // Lang1 and Lang2 use their own column; any other language uses TEXT_0. A DBNull
                // value yields null through "as string", and a row lacking the column makes the
                // indexer throw.
                switch (BDE.LanguageID)
                {
                    case EnumLanguageID.Lang1:
                        return Data["TEXT_1"] as string;
                    case EnumLanguageID.Lang2:
                        return Data["TEXT_2"] as string;
                    default:
                        return Data["TEXT_0"] as string;
                }
            }
        }

        internal NamedBDEObjectBase(DataRow Data, BDE BDE, ParentType Parent)
            : base(Data, BDE, Parent)
        { }

        public override string ToString()
        {
            return Name;
        }
    }
}
