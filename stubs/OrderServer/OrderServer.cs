// Stand-in for the shop's two servers, orders.example (orders and the web menu) and portal.example
// (pages), which the program reaches through this as its HTTP proxy: http_proxy=http://127.0.0.1:PORT.
// It holds one login and a web menu, given when it starts, a queue of events that an operator or a
// test adds while it runs, and a record of what the client asked. Asked directly (any other host):
//   POST /queue     one event: NEW_ORDER|id|timestamp|address|postcode|customer no|delivery or pickup|
//                   payment|name|phone|house no|qty#item#price|...  or  DELETE_ORDER|id
//   GET  /requests  what the client asked, a line each
// Usage: mono OrderServer.exe PORT USERNAME PASSWORD [MENU_FILE]
// MENU_FILE is what /menu.php answers: "0|title" (a top menu) and "level|title|do" lines, split by CR.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

/// <summary>
/// Each accepted connection is served on a thread-pool thread, which parses the request by hand and
/// builds the answer inside one lock, so the event queue, the orders, the open and rejected sets
/// and the request log change together. A NOTIFY call dequeues the next event; a NEW_ORDER event is
/// stored and stays open until CONFIRM_ORDER or REJECT_ORDER removes it. Portal pages are built
/// from the stored order's fields. An answer of null becomes 404 Not Found with an empty body.
/// </summary>
internal static class OrderServer
{
	private static readonly object Sync = new object();
	private static readonly Queue<string> Events = new Queue<string>();
	private static readonly Dictionary<string, string[]> Orders = new Dictionary<string, string[]>();
	private static readonly Dictionary<string, string> Rejected = new Dictionary<string, string>();
	private static readonly HashSet<string> Open = new HashSet<string>();
	private static readonly List<string> Requests = new List<string>();
	private static string username, password, menu;

	private static void Main(string[] args)
	{
		username = args[1];
		password = args[2];
		menu = args.Length > 3 ? File.ReadAllText(args[3]) : "";
		var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
		listener.Start();
		Console.WriteLine("OrderServer on 127.0.0.1:" + args[0]);
		while (true)
		{
			TcpClient client = listener.AcceptTcpClient();
			ThreadPool.QueueUserWorkItem(delegate
			{
				try
				{
					Serve(client);
				}
				catch (Exception e)
				{
					Console.WriteLine(e.Message);
				}
			});
		}
	}

	private static void Serve(TcpClient client)
	{
		using (client)
		using (NetworkStream stream = client.GetStream())
		{
			string[] requestLine = ReadLine(stream).Split(' ');
			string host = "";
			int length = 0;
			for (string header = ReadLine(stream); header != ""; header = ReadLine(stream))
			{
				string[] field = header.Split(new[] { ':' }, 2);
				if (field[0].Equals("Host", StringComparison.OrdinalIgnoreCase)) host = field[1].Trim();
				if (field[0].Equals("Content-Length", StringComparison.OrdinalIgnoreCase)) length = int.Parse(field[1]);
			}
			var body = new byte[length];
			for (int read = 0; read < length; ) read += stream.Read(body, read, length - read);
			var uri = new Uri(requestLine[1].StartsWith("/") ? "http://" + host + requestLine[1] : requestLine[1]);
			string type = "text/plain; charset=utf-8";
			byte[] answer;
			lock (Sync)
			{
				answer = Answer(uri, Encoding.UTF8.GetString(body), ref type);
			}
			string status = answer == null ? "404 Not Found" : "200 OK";
			answer = answer ?? new byte[0];
			byte[] head = Encoding.ASCII.GetBytes("HTTP/1.1 " + status + "\r\nContent-Type: " + type + "\r\nContent-Length: " + answer.Length + "\r\nConnection: close\r\n\r\n");
			stream.Write(head, 0, head.Length);
			stream.Write(answer, 0, answer.Length);
		}
	}

	private static string ReadLine(Stream stream)
	{
		var line = new List<byte>();
		for (int b = stream.ReadByte(); b != '\n' && b != -1; b = stream.ReadByte())
		{
			if (b != '\r') line.Add((byte)b);
		}
		return Encoding.UTF8.GetString(line.ToArray());
	}

	private static byte[] Answer(Uri uri, string body, ref string type)
	{
		Dictionary<string, string> query = uri.Query.TrimStart('?').Split('&').Where(p => p != "")
			.Select(p => p.Split(new[] { '=' }, 2)).GroupBy(p => p[0])
			.ToDictionary(g => g.Key, g => Uri.UnescapeDataString(g.First().Length > 1 ? g.First()[1] : ""));
		Func<string, string> get = name => query.ContainsKey(name) ? query[name] : "";
		if (uri.Host == "orders.example" || uri.Host == "portal.example")
		{
			Requests.Add(uri.Host + Uri.UnescapeDataString(uri.PathAndQuery));
		}
		if (uri.Host == "orders.example")
		{
			return Encoding.UTF8.GetBytes(uri.AbsolutePath == "/menu.php" ? menu : OrdersAnswer(get("username"), get("password"), get("do"), get("id"), get("message")));
		}
		if (uri.Host == "portal.example")
		{
			type = "text/html; charset=utf-8";
			string page = PortalPage(get("page"), get("id"), get("do"), get("username"));
			if (page != null && get("page") == "order2bon_2")
			{
				type = "text/plain; charset=windows-1252";
				return Encoding.GetEncoding(1252).GetBytes(page);
			}
			return page == null ? null : Encoding.UTF8.GetBytes(page);
		}
		switch (uri.AbsolutePath)
		{
			case "/queue":
				Events.Enqueue(body.Trim());
				return Encoding.UTF8.GetBytes("OK");
			case "/requests":
				return Encoding.UTF8.GetBytes(string.Join("\n", Requests));
		}
		return null;
	}

	private static string OrdersAnswer(string user, string pass, string action, string id, string message)
	{
		if (user != username || pass != password)
		{
			return "WRONG_USERNAME_OR_PASSWORD";
		}
		switch (action)
		{
			case "NOTIFY":
				if (Events.Count == 0)
				{
					return "OK";
				}
				string next = Events.Dequeue();
				string[] fields = next.Split('|');
				if (fields[0] == "NEW_ORDER")
				{
					Orders[fields[1]] = fields;
					Open.Add(fields[1]);
				}
				return next;
			case "CONFIRM_ORDER":
				return Open.Remove(id) ? "CONFIRM_OK" : "UNKNOWN_ORDER";
			case "REJECT_ORDER":
				if (!Open.Remove(id))
				{
					return "UNKNOWN_ORDER";
				}
				Rejected[id] = message;
				return "REJECT_OK";
			case "PING":
			case "DELETE_OK":
				return "OK";
		}
		return "UNKNOWN_COMMAND";
	}

	private static string PortalPage(string page, string id, string action, string user)
	{
		string[] order;
		Orders.TryGetValue(id, out order);
		switch (page)
		{
			case "order_state":
				return Html("Ordrer", user, "Åbne: " + string.Join(", ", Open) + "<br>I kø: " + Events.Count + "<br>Afvist: " +
					string.Join(", ", Rejected.Select(r => r.Key + " (" + WebUtility.HtmlEncode(r.Value) + ")")));
			case "order2html":
				return order == null ? null : Html(order[1], order[2], string.Join("<br>", Lines(order).Select(WebUtility.HtmlEncode)));
			case "order2bon_2":
				return order == null ? null : string.Join("\r\n", new[] { "control|align_center", "control|double_height", order[1], "control|double_height_off", order[2], "control|align_left" }
					.Concat(Lines(order)).Concat(new[] { "control|full_cut" }));
			case "pizzeria2":
				return Html(action, user, WebUtility.HtmlEncode(action));
		}
		return null;
	}

	/// <summary>
	/// The order's customer, delivery, payment and items, a line each.
	/// </summary>
	private static IEnumerable<string> Lines(string[] order)
	{
		Func<int, string> field = i => order.ElementAtOrDefault(i);
		yield return field(8);
		yield return field(3) + " " + field(10);
		yield return field(4);
		yield return field(9);
		yield return field(6) + " / " + field(7);
		foreach (string item in order.Skip(11))
		{
			yield return item.Replace("#", "  ");
		}
	}

	private static string Html(string title, string heading, string content)
	{
		return "<html><head><title>" + WebUtility.HtmlEncode(title) + "</title></head><body><h1>" + WebUtility.HtmlEncode(heading) + "</h1><p>" + content + "</p></body></html>";
	}
}
