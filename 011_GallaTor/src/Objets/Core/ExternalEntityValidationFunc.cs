namespace GallaTor.Objets.Core
{
    //Function signature of a validator for the UpdatableDataEntity
    public delegate bool ExternalEntityValidationFunc();
}
