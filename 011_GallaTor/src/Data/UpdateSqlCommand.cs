namespace GallaTor.Data;

/// <summary>
/// Classe de type DTO pour transporter les requêtes et les messages d'information à afficher lors du traitement de la requête
/// </summary>
public class UpdateSqlCommand
{
    private readonly string _sqlCommand;
    private readonly string _beginLogMessage;
    private readonly string _endLogMessage;

    public UpdateSqlCommand(string sqlCommand)
        : this(sqlCommand, string.Empty, string.Empty)
    {
    }

    public UpdateSqlCommand(string sqlCommand, string beginLogMessage, string endLogMessage)
    {
        _sqlCommand = sqlCommand;
        _beginLogMessage = beginLogMessage;
        _endLogMessage = endLogMessage;
    }

    public string SqlCommand => _sqlCommand;
    public string BeginLogMessage => _beginLogMessage;
    public string EndLogMessage => _endLogMessage;
    public bool HasBeginLogMessage => !string.IsNullOrWhiteSpace(_beginLogMessage);
    public bool HasEndLogMessage => !string.IsNullOrWhiteSpace(_endLogMessage);
}
