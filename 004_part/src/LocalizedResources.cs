/*
 * Gives lazy access to a ResourceManager over this assembly's resources, created on the first
 * GetResourceManager call and reused afterwards, plus a culture value that stays null until
 * SetCulture stores one.
 */
using System.Globalization;
using System.Resources;

internal sealed class LocalizedResources
{
	internal LocalizedResources()
	{
	}

	public static ResourceManager GetResourceManager()
	{
		if (object.ReferenceEquals(LocalizedResources.resourceManager, null))
		{
			ResourceManager manager = new ResourceManager(StringDecoder.GetString(-714467250), typeof(LocalizedResources).Assembly);
			LocalizedResources.resourceManager = manager;
		}
		return LocalizedResources.resourceManager;
	}

	public static CultureInfo GetCulture()
	{
		return LocalizedResources.culture;
	}

	public static void SetCulture(CultureInfo value)
	{
		LocalizedResources.culture = value;
	}

	private static ResourceManager resourceManager;

	private static CultureInfo culture;
}
