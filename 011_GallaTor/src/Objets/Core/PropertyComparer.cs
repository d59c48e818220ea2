using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Compare deux éléments sur la valeur d'une propriété, dans le sens de tri demandé (tri des listes liées).
    /// </summary>
    public class PropertyComparer<T> : IComparer<T>
    {
        private readonly PropertyDescriptor _property;
        private readonly ListSortDirection _direction;

        public PropertyComparer(PropertyDescriptor property, ListSortDirection direction)
        {
            _property = property;
            _direction = direction;
        }

        public int Compare(T x, T y)
        {
            int result = Comparer.Default.Compare(_property.GetValue(x), _property.GetValue(y));
            return _direction == ListSortDirection.Ascending ? result : -result;
        }
    }
}
