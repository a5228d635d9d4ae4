/// <summary>
/// Holds the versions of the Fody weaver and its Costura add-in as internal string constants.
/// </summary>
class ProcessedByFody
{
	internal const string FodyVersion = "4.2.1.0";
	internal const string Costura = "3.3.3.0";
}
