/// <summary>
/// Chooses between a web settings file and an application settings file.
/// </summary>
public enum ConfigFileType
{
	WebConfig = 0,
	AppConfig = 1,
}
