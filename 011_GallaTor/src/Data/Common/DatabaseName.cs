/*
 * Names target databases; the members run 0 to 7 in order, and Misc is fixed at 99.
 */
namespace GallaTor.Data.Common
{
    public enum DatabaseName
    {
        NonDefini,
        SqlServerEde,
        SqlServerInterService,
        AccessFactEdit,
        SqlServerCompactFactEdit,
        OracleMuse,
        MySqlParoisse,
        Octave,
        Misc = 99
    }
}
