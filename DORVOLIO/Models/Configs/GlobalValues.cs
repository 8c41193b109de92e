using System.Collections.Concurrent;

namespace DORVOLIO.Models.Configs;

/// <summary>
/// Values shared by name across the program, such as the connection string of "fsql".
/// Create returns the one instance kept under a name, making it on first use.
/// </summary>
public class GlobalValues
{
	private static readonly ConcurrentDictionary<string, GlobalValues> all = new ConcurrentDictionary<string, GlobalValues>();

	public string Name { get; private set; }
	public string ConnectionString { get; set; }

	public static GlobalValues Create(string name) => all.GetOrAdd(name, n => new GlobalValues { Name = n });
}

/// <summary>
/// A settings object kept under a name. Create stores the given settings (when not null) and
/// returns the entry for the name.
/// </summary>
public class GlobalSettings
{
	private static readonly ConcurrentDictionary<string, GlobalSettings> all = new ConcurrentDictionary<string, GlobalSettings>();

	public string Name { get; private set; }
	public object Settings { get; set; }

	public static GlobalSettings Create(object settings, string name)
	{
		var entry = all.GetOrAdd(name, n => new GlobalSettings { Name = n });
		if (settings != null) entry.Settings = settings;
		return entry;
	}
}

/// <summary>
/// Settings of the e-invoice (TicketBAI) gateway; the host program fills them.
/// </summary>
public class AppSetting
{
	public string EInvoiceCode { get; set; }
	public string TicketBAICode { get; set; }
	public string TicketBAI_API { get; set; }
}

/// <summary>
/// Program-wide options read by the invoice code; the host program fills them.
/// </summary>
public class GlobalConfig
{
	public bool IsDownloadQRCode { get; set; }
	public TicketConfig Ticket { get; set; } = new TicketConfig();
}

public class TicketConfig
{
	/// <summary>Series printed on the invoices, the first part of their invoice ID.</summary>
	public string InvoicePrinting { get; set; } = "";
}
