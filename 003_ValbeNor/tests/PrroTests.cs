/*
 * Tests Prro end to end against a separate server process, which a class fixture starts on two
 * free loopback ports and kills afterwards. Each test gets a register with a random fiscal number,
 * and checks and fiscal numbers are sent as CMS files signed by a throwaway self-signed
 * certificate. Returned receipts are decoded, signature-checked, deleted and compared field by
 * field with what was sent.
 */
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using ValbeNor;
using Xunit;

namespace ValbeNor.Tests;

// The replacement tax service, run as a child process on two free loopback ports.
public sealed class Server : IDisposable
{
    public readonly string Url, HttpUrl;
    readonly Process proc;

    public Server()
    {
        // Port 0 lets the system pick a free port. Both listeners are open at once so the two
        // ports differ, and both are stopped so the child can bind them.
        var a = new TcpListener(IPAddress.Loopback, 0);
        var b = new TcpListener(IPAddress.Loopback, 0);
        a.Start(); b.Start();
        int port = ((IPEndPoint)a.LocalEndpoint).Port, http = ((IPEndPoint)b.LocalEndpoint).Port;
        a.Stop(); b.Stop();
        // The server's path comes from assembly metadata under the key ServerDll; First throws if
        // it is missing.
        var dll = typeof(Server).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>().First(m => m.Key == "ServerDll").Value;
        proc = Process.Start(new ProcessStartInfo(Environment.GetEnvironmentVariable("DOTNET_HOST_PATH") ?? "dotnet", $"\"{dll}\" {port} {http}")
        { RedirectStandardOutput = true, UseShellExecute = false })!;
        // Blocks until the server prints its first line, for at most 60 seconds; .Result throws on
        // timeout.
        var line = proc.StandardOutput.ReadLineAsync().WaitAsync(TimeSpan.FromSeconds(60)).Result;
        Assert.StartsWith("ChkIncomeService", line);
        Url = $"http://127.0.0.1:{port}";
        HttpUrl = $"http://127.0.0.1:{http}/";
    }

    public void Dispose()
    {
        proc.Kill();
        proc.WaitForExit();
    }
}

/// <summary>
/// xUnit shares one Server across the class's tests but builds a new instance, with its own list of
/// files to delete, for each test.
/// </summary>
public class PrroTests(Server srv) : IClassFixture<Server>, IDisposable
{
    readonly List<string> files = new();

    /// <summary>
    /// Self-signed and valid from a day before to a day after the run starts.
    /// </summary>
    static readonly X509Certificate2 Cashier = new CertificateRequest("CN=cashier", RSA.Create(2048), HashAlgorithmName.SHA256,
        RSASignaturePadding.Pkcs1).CreateSelfSigned(DateTimeOffset.UtcNow.AddDays(-1), DateTimeOffset.UtcNow.AddDays(1));

    public void Dispose() => files.ForEach(File.Delete);

    string Temp(byte[] data)
    {
        var f = Path.GetTempFileName();
        files.Add(f);
        File.WriteAllBytes(f, data);
        return f;
    }

    /// <summary>
    /// The text is embedded in the CMS message rather than detached, so the receiver reads it from
    /// the signed file itself.
    /// </summary>
    string Signed(string text)
    {
        var cms = new SignedCms(new ContentInfo(Encoding.UTF8.GetBytes(text)));
        cms.ComputeSignature(new CmsSigner(Cashier));
        return Temp(cms.Encode());
    }

    /// <summary>
    /// Fails the test on an empty path and verifies the CMS signature only, not the certificate's
    /// trust. It then deletes the receipt file and returns its signed text.
    /// </summary>
    static string Receipt(string file)
    {
        Assert.NotEqual("", file);
        var cms = new SignedCms();
        cms.Decode(File.ReadAllBytes(file));
        cms.CheckSignature(true);
        File.Delete(file);
        return Encoding.UTF8.GetString(cms.ContentInfo.Content);
    }

    (Prro, string) Rro(Server s = null)
    {
        // "40" plus eight random digits, e.g. 4012345678, so each test usually has its own
        // register on the shared server.
        var fn = "40" + Random.Shared.Next(10000000, 99999999);
        var p = new Prro { urlDPS = (s ?? srv).Url, rro_fn = fn };
        Assert.True(p.Init());
        // The second value is a file whose signed content is the fiscal number, which LastChk,
        // delLastChk, infoRro and Ping take.
        return (p, Signed(fn));
    }

    [Fact]
    public void Init_GoodAddressTrue_BadAddressFalse()
    {
        Assert.True(new Prro { urlDPS = srv.Url }.Init());
        Assert.False(new Prro().Init());
        Assert.False(new Prro { urlDPS = "not an address" }.Init());
    }

    [Fact]
    public void SendChk_EachType_ReceiptOnlyWhenAsked_AndCancel()
    {
        var (p, _) = Rro();
        var chk = Signed("<CHECK/>");
        // Type codes 0 and 7 both come back as Unknown in the receipt.
        var names = new[] { "Unknown", "Chk", "Zreport", "Servicechk", "Unknown" };
        var types = new[] { 0, 1, 2, 3, 7 };
        for (int i = 0; i < types.Length; i++)
        {
            var r = Receipt(p.SendChk(1700000000 + i, chk, types[i], 10 + i, "off1", true));
            Assert.Equal("OK", p.Status);
            Assert.Equal("", p.errorMessage);
            Assert.StartsWith($"id={p.idCheck};rro_fn={p.rro_fn};local_number={10 + i};type={names[i]};date_time={1700000000 + i};id_offline=off1;id_cancel=;sha256=", r);
        }
        // Without the receipt flag, the call returns no file yet still sets Status and idCheck.
        Assert.Equal("", p.SendChk(1, chk, 1, 20));
        Assert.Equal("OK", p.Status);
        var id = p.idCheck;
        Assert.NotEqual("", id);
        Assert.Contains($"id_cancel={id};", Receipt(p.SendChk(2, chk, 1, 21, "", true, id)));
        // The cancelling check gets an id of its own.
        Assert.NotEqual(id, p.idCheck);
    }

    [Fact]
    public void SendChk_Refused_StatusErrorAndNoFile()
    {
        var (p, _) = Rro();
        var chk = Signed("<CHECK/>");
        // A cancel id that names no kept check gives an error and clears idCheck.
        Assert.Equal("", p.SendChk(1, chk, 1, 1, "", true, "999999999"));
        Assert.Equal("ERROR", p.Status);
        Assert.Contains("not found", p.errorMessage);
        Assert.Equal("", p.idCheck);
        Assert.Equal("", p.SendChk(1, Temp([]), 1, 1, "", true));
        Assert.Equal(("ERROR", "empty signature"), (p.Status, p.errorMessage));
        // Plain bytes that are not CMS fail as a bad signature.
        Assert.Equal("", p.SendChk(1, Temp(Encoding.UTF8.GetBytes("<CHECK/>")), 1, 1, "", true));
        Assert.StartsWith("bad signature", p.errorMessage);
    }

    [Fact]
    public void LastChk_ReceiptOfLastCheck_ErrorWhenNone()
    {
        var (p, fn) = Rro();
        Assert.Equal("", p.LastChk(fn));
        Assert.Equal(("ERROR", "no checks"), (p.Status, p.errorMessage));
        var chk = Signed("<CHECK/>");
        // Sent without the receipt flag; LastChk must then return the second check (local number
        // 2) and set idCheck to its id.
        p.SendChk(1, chk, 1, 1);
        p.SendChk(2, chk, 1, 2);
        var id = p.idCheck;
        var r = Receipt(p.LastChk(fn));
        Assert.Equal(("OK", id), (p.Status, p.idCheck));
        Assert.StartsWith($"id={id};rro_fn={p.rro_fn};local_number=2;", r);
    }

    [Fact]
    public void DelLastChk_DeletesLast_ErrorWhenNothingLeft()
    {
        var (p, fn) = Rro();
        var chk = Signed("<CHECK/>");
        p.SendChk(1, chk, 1, 1);
        var first = p.idCheck;
        p.SendChk(2, chk, 1, 2);
        var second = p.idCheck;
        Assert.StartsWith($"id={second};", Receipt(p.delLastChk(fn)));
        Assert.Equal(("OK", second), (p.Status, p.idCheck));
        Assert.StartsWith($"id={first};", Receipt(p.LastChk(fn)));
        // Deleting the first check empties the register, so the next delete fails and clears
        // idCheck.
        Receipt(p.delLastChk(fn));
        Assert.Equal("", p.delLastChk(fn));
        Assert.Equal(("ERROR", "nothing to delete", ""), (p.Status, p.errorMessage, p.idCheck));
    }

    [Fact]
    public void InfoRro_RegisterState_EmptyOnBadSignature()
    {
        var (p, fn) = Rro();
        p.SendChk(1, Signed("<CHECK/>"), 1, 7);
        var info = p.infoRro(fn);
        Assert.Equal((p.rro_fn, 7, p.idCheck), (info.RroFn, info.LastLocalNumber, info.LastId));
        // An unsigned file gives an empty response, compared by value with a new one.
        Assert.Equal(new Com.Programika.Rro.Ws.Chk.RroInfoResponse(), p.infoRro(Temp(Encoding.UTF8.GetBytes(p.rro_fn))));
    }

    [Fact]
    public void Ping_TrueWhileServerRuns_FalseAfterItStops()
    {
        // A separate server is used because this test stops it, and the shared one must keep
        // running.
        var own = new Server();
        var (p, fn) = Rro(own);
        Assert.True(p.Ping(1, fn));
        Assert.Equal("OK", p.Status);
        own.Dispose();
        Assert.False(p.Ping(1, fn));
        // With the server gone, Status stays empty rather than ERROR, for Ping and SendChk alike.
        Assert.Equal("", p.Status);
        Assert.Equal("", p.SendChk(1, fn, 1, 1, "", true));
        Assert.Equal("", p.Status);
    }

    [Fact]
    public void SendRequest_PostFileAndGet_ReturnBody()
    {
        var (p, fn) = Rro();
        p.SendChk(1, Signed("<CHECK/>"), 1, 5);
        // The exact JSON both routes return, built from the check just sent with local number 5.
        var body = $"{{ \"rroFn\": \"{p.rro_fn}\", \"lastLocalNumber\": 5, \"lastId\": \"{p.idCheck}\" }}";
        Assert.Equal(body, p.SendRequest("POST", srv.HttpUrl, "application/octet-stream", fn));
        Assert.Equal(body, p.SendRequest("get", srv.HttpUrl + "?rro_fn=" + p.rro_fn));
        Assert.StartsWith("bad signature", p.SendRequest("POST", srv.HttpUrl, "application/octet-stream", Temp([1, 2])));
    }

    [Fact]
    public void MissingCashierFile_Throws()
    {
        var (p, _) = Rro();
        // A fresh, nonexistent file name in the temp folder; every call throws instead of setting
        // Status.
        var missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".p7s");
        Assert.Throws<FileNotFoundException>(() => p.SendChk(1, missing, 1, 1));
        Assert.Throws<FileNotFoundException>(() => p.LastChk(missing));
        Assert.Throws<FileNotFoundException>(() => p.delLastChk(missing));
        Assert.Throws<FileNotFoundException>(() => p.infoRro(missing));
        Assert.Throws<FileNotFoundException>(() => p.Ping(1, missing));
    }
}
