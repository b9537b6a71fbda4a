using System;
using System.IO;
using TorsaLio.CSLMail;
using Xunit;

// The POP3 client against dovecot on 127.0.0.1:110 (tools/peers.sh: user pelvenia, password pelvenia).
public class POP3Tests
{
	const string Maildir = "/var/lib/pelvenia-pop3/mail/pelvenia/Maildir/new/";

	static POP3 LoggedIn(string password)
	{
		POP3 pop = new POP3();
		pop.Server = "127.0.0.1";
		pop.Username = "pelvenia";
		pop.Password = password;
		Assert.True(pop.Connect(), pop.Error);
		return pop;
	}

	// Puts a message into the mailbox under a maildir name (delivery time first, so it sorts after the
	// older ones and gets the highest number), fetches it as the newest one and deletes it again.
	static string Fetch(POP3 pop, string message)
	{
		File.WriteAllText(Maildir + DateTimeOffset.UtcNow.ToUnixTimeSeconds() + "." + Guid.NewGuid().ToString("N"), message.Replace("\n", "\r\n"));
		Assert.True(pop.Login(), pop.Error);
		Assert.True(pop.GetMailboxDetails(), pop.Error);
		int n = pop.TotalMailCount;
		Assert.True(pop.GetMailSize(n) > 0 && pop.TotalMailSize >= pop.GetMailSize(n));
		string mail = pop.FetchEmail(n);
		Assert.True(mail != null, pop.Error);
		Assert.True(pop.DeleteEmail(n), pop.Error);
		Assert.True(pop.Close());
		return mail;
	}

	[Fact]
	public void FetchesAMessageFromTheMailbox()
	{
		POP3 pop = LoggedIn("pelvenia");
		string mail = Fetch(pop, "From: sender@localhost\nTo: pelvenia@localhost\nSubject: Disk C: low\nDate: Tue, 15 Dec 2026 01:00:00 +0000\n\nFree space below 10%.\n");
		Assert.Equal("sender@localhost", pop.From);
		Assert.Equal("pelvenia@localhost", pop.To);
		Assert.Equal("Disk C: low", pop.Subject);
		Assert.Contains("Free space below 10%.", mail);
	}

	[Fact]
	public void MultipartMessageIsSplitIntoSectionsAndAttachmentSaved()
	{
		POP3 pop = LoggedIn("pelvenia");
		Fetch(pop, "From: sender@localhost\nSubject: Report\nMIME-Version: 1.0\nContent-Type: multipart/mixed; boundary=\"b1\"\n\n"
			+ "--b1\nContent-Type: text/plain\n\nplain text\n--b1\nContent-Type: text/html\n\n<b>html</b>\n"
			+ "--b1\nContent-Type: application/octet-stream; name=\"Report.bin\"\nContent-Transfer-Encoding: base64\n\nQUJD\n--b1--\n");
		Assert.Equal("1.0", pop.MimeVersion);
		Assert.Equal(3, pop.MailSections);
		string body = null, type = null, name = null;
		Assert.True(pop.GetMailSection(1, ref body, ref type, ref name));
		Assert.Equal("text/plain", type);
		Assert.Equal("plain text", body.Trim());
		Assert.True(pop.GetMailSection(2, ref body, ref type, ref name));
		Assert.Equal("text/html", type);
		Assert.True(pop.GetMailSection(3, ref body, ref type, ref name));
		Assert.Equal("base64", type);
		Assert.Equal("report.bin", name);
		string path = Path.GetTempFileName();
		Assert.True(pop.SaveAttachment(body, path));
		Assert.Equal("ABC", File.ReadAllText(path));
		File.Delete(path);
		Assert.False(pop.GetMailSection(4, ref body, ref type, ref name));
	}

	[Fact]
	public void WrongPasswordIsRefused()
	{
		POP3 pop = LoggedIn("wrong");
		Assert.False(pop.Login());
		Assert.StartsWith("-ERR", pop.Error);
		pop.Close();
		Assert.False(pop.GetMailboxDetails());
		Assert.Equal("Not connected to POP server", pop.Error);
	}
}
