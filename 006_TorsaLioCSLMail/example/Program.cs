// Example (job L1): connects to a POP3 server, logs in, reads the mailbox details and fetches one message.
// Usage: mono POP3Example.exe [server] [port] [user] [password] [message number]
using System;
using TorsaLio.CSLMail;

class Program
{
	static int Main(string[] args)
	{
		POP3 pop = new POP3();
		pop.Server = args.Length > 0 ? args[0] : "127.0.0.1";
		pop.Port = args.Length > 1 ? int.Parse(args[1]) : 110;
		pop.Username = args.Length > 2 ? args[2] : "pelvenia";
		pop.Password = args.Length > 3 ? args[3] : "pelvenia";
		int index = args.Length > 4 ? int.Parse(args[4]) : 1;

		if(!pop.Connect() || !pop.Login() || !pop.GetMailboxDetails())
		{
			Console.WriteLine("POP3 error: " + pop.Error);
			pop.Close();
			return 1;
		}
		Console.WriteLine("Messages: " + pop.TotalMailCount + ", total size: " + pop.TotalMailSize);

		string mail = pop.FetchEmail(index);
		if(mail == null)
		{
			Console.WriteLine("POP3 error: " + pop.Error);
			pop.Close();
			return 1;
		}
		Console.WriteLine("From: " + pop.From);
		Console.WriteLine("Subject: " + pop.Subject);
		Console.WriteLine(mail);
		pop.Close();
		return 0;
	}
}
