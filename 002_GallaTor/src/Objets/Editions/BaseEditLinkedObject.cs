using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
	/// <summary>
	/// Entité métier gérant liens d'édition sur les objets métier InterBase.
	/// Hérite de la base SerializableObject.
	/// </summary>
	[Serializable()]
	public class BaseEditLinkedObject : SerializableObject
	{
		#region Constructeurs

		/// <summary>
		/// <para>Constructeur explicite de l'entité.</para>
		/// </summary>
		/// <param name="id">L'identifiant de l'objet dans InterBase pris en lien d'édition</param>
		/// <param name="type">Le type d'objet InterBase pris en lien d'édition</param>
		protected BaseEditLinkedObject(Int32 id, Int32 type)
		{
			// The properties have public setters, so a link built here can be changed later.
			// Equals and GetHashCode depend on both fields, so it must not be mutated while stored
			// as a dictionary key.
			this.Id = id;
			this.TypeObjet = type;
		}

		/// <summary>
		/// Constructeur de sérialisation de l'entité BaseEditLinkedObject.
		/// </summary>
		/// <param name="info">
		/// Informations sur les données de l'objet sérialisé.
		/// </param>
		/// <param name="context">
		/// Informations contextuelles de source et de destination de l'objet.
		/// </param>
		protected BaseEditLinkedObject(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// <para>Méthode de sérialisation de l'entité BaseEditLinkedObject.</para>
		/// <para>Implémentation de l'interface <see cref="ISerializable"/> pour
		///	la sérialisation de l'objet.</para>
		/// </summary>
		/// <param name="info">
		/// Stocke les données requises pour sérialiser l'objet cible.
		/// </param>
		/// <param name="context">
		/// Informations contextuelles de source et de destination de l'objet.
		/// </param>
		[SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Only the base state goes into SerializationInfo; Id and TypeObjet travel through
			// InternalSerializeOwnedData.
			base.GetObjectData(info, context);
		}

		#endregion

		#region Methodes protégées

		/// <summary>
		/// Sérialisation les données propres à cette entité.
		/// </summary>
		/// <param name="writer">Le stream où on sérialise</param>
		/// <param name="context">Le contexte de sérialisation</param>
		protected override void InternalSerializeOwnedData(SerializationWriter writer, Object context)
		{
			// This is checked before the base call, so a null writer fails here and not inside the
			// base.
			if (writer == null)
				throw new ArgumentNullException("writer");

			// sauvegarder propriétés de la base
			base.InternalSerializeOwnedData(writer, context);

			// sauvegarder les champs de cette classe
			writer.WriteOptimized(Id);
			// The write order must match the read order in InternalDeserializeOwnedData, Id then
			// TypeObjet, or the fields come back swapped.
			writer.WriteOptimized(TypeObjet);
		}

		/// <summary>
		/// Désérialisation les données propres à cette entité.
		/// </summary>
		/// <param name="reader">Le stream d'où on désérialise</param>
		/// <param name="context">Le contexte de désérialisation</param>
		protected override void InternalDeserializeOwnedData(SerializationReader reader, Object context)
		{
			// A null reader is rejected before any base state is read.
			if (reader == null)
				throw new ArgumentNullException("reader");

			// récupérer propriétés base
			base.InternalDeserializeOwnedData(reader, context);

			// récupérer les champs de cette classe
			this.Id = reader.ReadOptimizedInt32();
			// These are read after the base data, mirroring the writer, which serialises the base
			// before this class.
			this.TypeObjet = reader.ReadOptimizedInt32();
		}
		
		#endregion

		#region Méthodes publiques

		/// <summary>
		/// Représentation de chaine
		/// </summary>
		public override String ToString()
		{
			// The invariant format keeps this text the same under every culture.
			return "Type {0} / Id = {1}".ToFormatInvariant(
				this.TypeObjet, this.Id);
		}

		/// <summary>
		/// <para>This property is the operator == hook</para>
		/// <para>Property that provides an object oriented hook to the equality operator.</para>
		/// <para>Valid equality checking occurrs between derived objects of the same type.
		/// In try to compare a Class AClassType to an object of class ADerivedClassType should return 
		/// <see langword="false"/> because the object's type's are not equal.</para>
		/// </summary>
		public override Boolean Equals(Object obj)
		{
			// The exact runtime type must match, so a derived instance never equals a base
			// instance with the same Id and TypeObjet; this keeps Equals symmetric across the
			// hierarchy.
			if (obj == null || this.GetType() != obj.GetType())
			{
				return false;
			}

			// This cast cannot fail, because the type check above guarantees the same runtime
			// type.
			BaseEditLinkedObject thisObj = (BaseEditLinkedObject)obj;
			
			// Value equality is defined by Id and TypeObjet only.
			return (thisObj.Id == this.Id &&
				thisObj.TypeObjet == this.TypeObjet);
		}

		/// <summary>
		/// <para>Standard GetHashCode function.</para>
		/// <para>Base implementation based on a logical XOR of the same hash codes of type System.Int32.</para>
		/// <para>Classes overriding this class should re-implement their own GetHashCode to ensure uniqueness.</para>
		/// </summary>
		/// <returns>System.Int32 to designate the
		/// hashcode of the logical XOR used in this method.</returns>
		public override Int32 GetHashCode()
		{
			// Id and TypeObjet are swapped in the XOR with no effect on the result, so (Type 3, Id
			// 5) and (Type 5, Id 3) share hash 6; equal objects still always share a hash, since
			// both fields take part in Equals.
			return (Int32)(this.Id ^ this.TypeObjet);
		}
		
		/// <summary>
		/// <para>Identifiant de l'objet métier</para>
		/// </summary>
		public Int32 Id { get; set; }
		
		/// <summary>
		/// <para>Identifiant du type de l'objet métier</para>
		/// </summary>
		public Int32 TypeObjet { get; set; }

		/// <summary>
		/// Valide la liaison d'édition/objet métier
		/// </summary>
		/// <returns>Vrai si la liaison d'édition est valide</returns>
		public virtual bool Validate()
		{
			// A link is valid only when both fields are set or both are zero; zero/zero means "no
			// linked object". For example, Id 12 with TypeObjet 0 is rejected.
			if (this.Id == 0 && this.TypeObjet == 0)
				return true;

			if (this.Id != 0 && this.TypeObjet != 0)
				return true;

			if (this.Id != 0 && this.TypeObjet == 0)
				return false;

			if (this.Id == 0 && this.TypeObjet != 0)
				return false;

			// Never reached, because the four cases above cover every combination of zero and
			// non-zero.
			return false;
		}
		
		#endregion

		#region Méthodes Statiques

		/// <summary>
		/// <para>Métode statique surchargeant l'opérateur == pour l'objet <see cref="BaseEditLinkedObject"/>.</para>
		/// <para>Heritée de la classe de base, copiée ici pour respecter la FxCopRule suivante :</para>
		/// <para>CA1013 : Microsoft.Usage : Add an overload of the equality operator that takes 'BaseEditLinkedObject' as a parameter.
		/// For languages that support operator overloading, a type should also overload the equality
		/// operator when overriding the Equals method. This enables you to compare two instances for value equality.
		/// If this method is not already overloaded, define the equality operator to return the same result as
		/// returned from overloading the Equals method.</para>
		/// </summary>
		/// <param name="obj1">Premier objet de l'équation</param>
		/// <param name="obj2">Second objet de l'équation</param>
		/// <returns>Le résultat de l'opération</returns>
		public static Boolean operator ==(BaseEditLinkedObject obj1, BaseEditLinkedObject obj2)
		{
			// Object.Equals handles null on either side before calling the override, so comparing
			// two nulls gives true and a null against an instance gives false, with no
			// NullReferenceException.
			return Object.Equals(obj1, obj2);
		}

		/// <summary>
		/// <para>Métode statique surchargeant l'opérateur != pour l'objet <see cref="BaseEditLinkedObject"/>.</para>
		/// <para>Heritée de la classe de base, copiée ici pour respecter la FxCopRule suivante :</para>
		/// <para>CA1013 : Microsoft.Usage : Add an overload of the equality operator that takes 'BaseEditLinkedObject' as a parameter.
		/// For languages that support operator overloading, a type should also overload the equality
		/// operator when overriding the Equals method. This enables you to compare two instances for value equality.
		/// If this method is not already overloaded, define the equality operator to return the same result as
		/// returned from overloading the Equals method.</para>
		/// </summary>
		/// <param name="obj1">Premier objet de l'équation</param>
		/// <param name="obj2">Second objet de l'équation</param>
		/// <returns>Le résultat de l'opération</returns>
		public static Boolean operator !=(BaseEditLinkedObject obj1, BaseEditLinkedObject obj2)
		{
			// This must stay the exact negation of ==, so both operators agree for every pair,
			// null included.
			return !Object.Equals(obj1, obj2);
		}
		
		#endregion
	}
}
