/*
 * Adds audit fields on top of UpdatableDataEntity: creation date, update date, suppression code
 * and user name. A new entity takes the current time, code "0" and the current user name truncated
 * to 10 characters. A row-loaded entity reads DCRE, DMAJ, COSU and UTILISATEUR when those columns
 * are not null. Every notified property change restamps the user, and the four fields are
 * serialized after the base data.
 */
using System;
using System.Data;
using System.Globalization;
using System.Runtime.Serialization;
using GallaTor.Extensions;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.Core{
    [Serializable]
    public abstract class UpdatableDataEntityAvecHistoMaj : UpdatableDataEntity{
        private DateTime _dateCreation;
        private DateTime _dateMaj;
        private String _codeSuppression;
        private String _utilisateur;

        #region Serialisable Object & Ancestors

        protected UpdatableDataEntityAvecHistoMaj(SerializationInfo info, StreamingContext context)
            : base(info, context){
        }

        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context){
            base.GetObjectData(info, context);
        }

        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context){
            if (writer == null){
                throw new ArgumentNullException("writer");
            }
            base.InternalSerializeOwnedData(writer, context);

            // These writes come after the base data and must stay in step with the reads in
            // InternalDeserializeOwnedData.
            writer.WriteOptimized(_dateCreation);
            writer.WriteOptimized(_dateMaj);
            writer.WriteOptimized(_codeSuppression);
            writer.WriteOptimized(_utilisateur);
        }

        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context){
            if (reader == null){
                throw new ArgumentNullException("reader");
            }
            base.InternalDeserializeOwnedData(reader, context);

            _dateCreation = reader.ReadOptimizedDateTime();
            _dateMaj = reader.ReadOptimizedDateTime();
            _codeSuppression = reader.ReadOptimizedString();
            _utilisateur = reader.ReadOptimizedString();
        }

        #endregion Serialisable Object & Ancestors

        #region Classic members

        //Constructeur d'entité vide
        protected UpdatableDataEntityAvecHistoMaj()
            : base(){ //Appel le constructeur UpdatableDataEntity()
            // DateTime.Now is read twice, so the two dates can differ by a few ticks.
            _dateCreation = DateTime.Now;
            _dateMaj = DateTime.Now;
            _codeSuppression = "0";
            _utilisateur = CurrentUser.GetNomUtilisateurTruncated(10);
        }

        //Constructeur standard, à appeler en base de toutes les classes derivées d'UpdatableDataEntity
        protected UpdatableDataEntityAvecHistoMaj(DataRow dRow, Int32 rowPosition)
            : base(dRow, rowPosition){ //Appel le constructeur UpdatableDataEntity(dRow, rowPosition)
        }

        #endregion Classic members

        #region Flags Internes sur les évenements

        protected override void FillEntityFromDataRow(DataRow dRow, Int32 rowPosition){
            if (dRow == null){
                throw new ArgumentNullException("dRow");
            }
            // A null column leaves its field as it was; for row-built entities that means
            // DateTime.MinValue or a null string. Dates go through their string form and are
            // parsed with the current culture.
            if (!dRow.IsNull("DCRE")){
                _dateCreation = dRow["DCRE"].ToString().ToDateTime(CultureInfo.CurrentCulture);
            }
            if (!dRow.IsNull("DMAJ")){
                _dateMaj = dRow["DMAJ"].ToString().ToDateTime(CultureInfo.CurrentCulture);
            }
            if (!dRow.IsNull("COSU")){
                _codeSuppression = dRow["COSU"].ToString();
            }
            if (!dRow.IsNull("UTILISATEUR")){
                _utilisateur = dRow["UTILISATEUR"].ToString();
            }
        }

        protected override void AfterPropertyChanged(string propName){
            base.AfterPropertyChanged(propName);
            // Runs after every notified change, including bookkeeping ones such as IsDataSaving.
            // It does not raise a notification for Utilisateur and does not touch the update date.
            _utilisateur = CurrentUser.GetNomUtilisateurTruncated(10);
        }

        #endregion Flags Internes sur les évenements

        #region Propriétés de l'entité (historisation)

        public DateTime Dcre{
            get { return _dateCreation; }
        }

        public DateTime Dmaj{
            get { return _dateMaj; }
        }

        public String Cosu{
            get { return _codeSuppression; }
        }

        public String Utilisateur{
            get { return _utilisateur; }
        }

        #endregion Propriétés de l'entité (historisation)
    }
}
