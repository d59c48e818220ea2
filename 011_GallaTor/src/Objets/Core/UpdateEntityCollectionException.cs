using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using GallaTor.Extensions;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Exception capturé lors de la mise-à-jour
    /// </summary>
    /// <typeparam name="T">Objet associé à la capture de la mise-à-jour</typeparam>
    /// <threadsafety static="false" instance="false" />
    [Serializable()]
    public sealed class UpdateEntityCollectionException<T> : Exception where T : BaseEntity
    {
        /// <summary>
        /// Holds the text returned by Message, so InitializeMessage can replace it after
        /// construction; it is serialized under the key "message".
        /// </summary>
        private string _message;

        /// <summary>
        /// Deserialization constructor; being private is enough because the runtime finds it by
        /// reflection on a sealed type.
        /// </summary>
        private UpdateEntityCollectionException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Restores the text written by GetObjectData; with no info it falls back to the base
            // message.
            this._message = (info == null) ? base.Message : info.GetString("message");
        }

        /// <summary>
        /// Exception levée quand il s'agit de sérialiser
        /// </summary>
        /// <param name="info">Info de sérialisation</param>
        /// <param name="context">Contexte de sérialisation</param>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base writes its own fields first; the extra "message" entry is what carries a
            // message set by InitializeMessage.
            base.GetObjectData(info, context);

            if (info != null)
            {
                info.AddValue("message", this._message);
            }
        }

        /// <summary>
        /// Initializes a new instance of the exception class.
        /// </summary>
        public UpdateEntityCollectionException()
            : base()
        {
            // Copies the base text so Message is never null before InitializeMessage runs.
            this._message = base.Message;
        }

        /// <summary>
        /// Initializes a new instance of the exception class with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public UpdateEntityCollectionException(string message)
            : base(message)
        {
            this._message = base.Message;
        }

        /// <summary>
        /// Initializes a new instance of the exception class with a specified error message and a reference to the inner exception that is the cause of this exception.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        /// <param name="innerException">The exception that is the cause of the current exception, or a null reference (Nothing in Visual Basic) if no inner exception is specified.</param>
        public UpdateEntityCollectionException(string message, Exception innerException)
            : base(message, innerException)
        {
            this._message = base.Message;
        }

        /// <summary>
        /// Message d'erreur
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public override string Message
        {
            get
            {
                return this._message;
            }
        }

        /// <summary>
        /// Replaces the message with one of four formatted texts, picked by whether an item is
        /// given and whether the action is MiseAJourProcedure. With an item, its full type name and
        /// ObjectId are added after the action name.
        /// </summary>
        public void InitializeMessage(T itemUpdating, ActionRealiseSurObjet action)
        {
            // Yields null for a value that is not a defined member of the enum.
            string actionName = Enum.GetName(typeof(ActionRealiseSurObjet), action);

            if (itemUpdating == null)
            {
                if (action == GallaTor.Objets.Core.ActionRealiseSurObjet.MiseAJourProcedure)
                {
                    this._message = CB_Objets_Core.UpdateEntityCollectionException_InitializeMessage_Message1.ToFormatInvariant(actionName);
                }
                else
                {
                    this._message = CB_Objets_Core.UpdateEntityCollectionException_InitializeMessage_Message2.ToFormatInvariant(actionName);
                }
            }
            else
            {
                if (action == GallaTor.Objets.Core.ActionRealiseSurObjet.MiseAJourProcedure)
                {
                    this._message = CB_Objets_Core.UpdateEntityCollectionException_InitializeMessage_Message3.ToFormatInvariant(actionName, itemUpdating.GetType().FullName, itemUpdating.ObjectId);
                }
                else
                {
                    this._message = CB_Objets_Core.UpdateEntityCollectionException_InitializeMessage_Message4.ToFormatInvariant(actionName, itemUpdating.GetType().FullName, itemUpdating.ObjectId);
                }
            }
        }

    }
}
