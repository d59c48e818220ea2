/*
 * Throws an exception reporting missing database settings for a given id, with the message
 * formatted from CB_Data text.
 */
using CB_Data = GallaTor.Data.CB_Data;
using GallaTor.Extensions;
using System;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Data
{
    public sealed class DbSettingsMisssingException : Exception
    {
        private DbSettingsMisssingException(string message) : base(message)
        {
        }

        [DoesNotReturn]
        public static void Throw(DBId dbUid)
        {
            // A null id is written as "null" so that building the message cannot fail on it.
            string text = dbUid is null ? "null" : dbUid.ToLitteralString();
            throw new DbSettingsMisssingException(CB_Data.BaseDatabaseSettings_SettingsMissing.ToFormatInvariant(text));
        }
    }
}
