using System;

namespace GallaTor.Data
{
    /// <summary>
    /// Identifiant fort d'une base de données (son nom ou son identifiant unique).
    /// </summary>
    public sealed class DBId : IEquatable<DBId>
    {
        private readonly string _value;

        /// <summary>
        /// Constructeur de <see cref="DBId"/>.
        /// </summary>
        /// <param name="value">Nom ou identifiant unique de la base de données.</param>
        public DBId(string value)
        {
            _value = value;
        }

        /// <summary>
        /// Obtient la valeur littérale de l'identifiant.
        /// </summary>
        public string ToLitteralString() => _value;

        public bool Equals(DBId other) => other is not null && string.Equals(_value, other._value, StringComparison.Ordinal);

        public override bool Equals(object obj) => Equals(obj as DBId);

        public override int GetHashCode() => StringComparer.Ordinal.GetHashCode(_value);

        public override string ToString() => _value;

        public static bool operator ==(DBId left, DBId right) => left is null ? right is null : left.Equals(right);

        public static bool operator !=(DBId left, DBId right) => !(left == right);
    }
}
