/*
 * Holds a module name, its SqlModuleType and its SQL text, all set once by the constructor and
 * read-only outside the class.
 */
namespace GallaTor.Data;

public sealed class SqlCheckCommand
{
    public SqlCheckCommand(string moduleName, SqlModuleType moduleType, string sqlCommand)
    {
        ModuleName = moduleName;
        ModuleType = moduleType;
        SqlCommand = sqlCommand;
    }

    public string ModuleName { get; private set; }
    public SqlModuleType ModuleType { get; private set; }
    public string SqlCommand { get; private set; }
}
