// Stand-in for the tax service (ChkIncomeService over gRPC, and its plain HTTP endpoint) on this machine.
// Start: dotnet ChkIncomeService.dll PORT [HTTP_PORT]: gRPC (HTTP/2, no TLS) on 127.0.0.1:PORT, HTTP/1.1 on
// 127.0.0.1:HTTP_PORT (default PORT+1). Every signed file must be CMS signed data with its content inside (its
// signature is checked, not its certificate's trust). Checks sent are kept in memory per register fiscal number
// (rro_fn), numbered 1, 2, ...; a cancel id must name a kept check of that register. lastChk, delLastChk and infoRro
// take the register from the content of rro_fn_sign. A receipt (data_sign) is CMS signed data, signed with the
// server's own key, over "id=..;rro_fn=..;local_number=..;type=..;date_time=..;id_offline=..;id_cancel=..;sha256=.."
// (sha256: hex of the received signed check). HTTP: POST of a signed file, or GET /?rro_fn=N, answers the
// register's state (fiscal number, last check's local number and id) as JSON; a bad signature gives 400.
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using Com.Programika.Rro.Ws.Chk;
using Google.Protobuf;
using Grpc.Core;
using Microsoft.AspNetCore.Server.Kestrel.Core;

int port = int.Parse(args[0]), httpPort = args.Length > 1 ? int.Parse(args[1]) : port + 1;
var builder = WebApplication.CreateBuilder();
builder.Logging.ClearProviders();
builder.WebHost.ConfigureKestrel(k =>
{
    k.Listen(IPAddress.Loopback, port, o => o.Protocols = HttpProtocols.Http2);
    k.Listen(IPAddress.Loopback, httpPort, o => o.Protocols = HttpProtocols.Http1);
});
builder.Services.AddGrpc();
builder.Services.AddSingleton<Store>();
var app = builder.Build();
app.MapGrpcService<ChkService>();
app.MapGet("/", (string rro_fn, Store s) => Results.Content(s.Info(rro_fn).ToString(), "application/json"));
app.MapPost("/", async (HttpRequest req, Store s) =>
{
    var body = await ByteString.FromStreamAsync(req.Body);
    try { return Results.Content(s.Info(Store.Rro(body)).ToString(), "application/json"); }
    catch (CryptographicException e) { return Results.Text(e.Message, statusCode: 400); }
});
await app.StartAsync();
Console.WriteLine($"ChkIncomeService: gRPC 127.0.0.1:{port}, HTTP 127.0.0.1:{httpPort}");
await app.WaitForShutdownAsync();

class ChkService(Store s) : ChkIncomeService.ChkIncomeServiceBase
{
    public override Task<CheckResponse> sendChkV2(Check c, ServerCallContext _) => Task.FromResult(s.Add(c));
    public override Task<CheckResponse> lastChk(CheckRequest r, ServerCallContext _) => Task.FromResult(s.Last(r.RroFnSign, false));
    public override Task<CheckResponse> delLastChk(CheckRequest r, ServerCallContext _) => Task.FromResult(s.Last(r.RroFnSign, true));
    public override Task<CheckResponse> ping(Check c, ServerCallContext _) => Task.FromResult(new CheckResponse { Status = CheckResponse.Types.Status.Ok });
    public override Task<RroInfoResponse> infoRro(CheckRequest r, ServerCallContext _)
    {
        try { return Task.FromResult(s.Info(Store.Rro(r.RroFnSign))); }
        catch (CryptographicException e) { throw new RpcException(new Status(StatusCode.InvalidArgument, e.Message)); }
    }
}

class Store
{
    record Kept(string Id, Check C);
    readonly Dictionary<string, List<Kept>> rros = new();
    readonly X509Certificate2 cert;
    int lastId;

    public Store()
    {
        var req = new CertificateRequest("CN=ChkIncomeService", RSA.Create(2048), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
        cert = req.CreateSelfSigned(DateTimeOffset.UtcNow.AddDays(-1), DateTimeOffset.UtcNow.AddYears(1));
    }

    static byte[] Content(ByteString sign)
    {
        if (sign.IsEmpty) throw new CryptographicException("empty signature");
        var cms = new SignedCms();
        try { cms.Decode(sign.Span); cms.CheckSignature(true); }
        catch (CryptographicException e) { throw new CryptographicException("bad signature: " + e.Message); }
        return cms.ContentInfo.Content;
    }

    public static string Rro(ByteString sign) => Encoding.UTF8.GetString(Content(sign)).Trim();

    List<Kept> Checks(string fn) => rros.TryGetValue(fn, out var l) ? l : rros[fn] = new();

    static CheckResponse Fail(string message) => new() { Status = CheckResponse.Types.Status.Error, ErrorMessage = message };

    CheckResponse Answer(Kept k)
    {
        var c = k.C;
        var text = $"id={k.Id};rro_fn={c.RroFn};local_number={c.LocalNumber};type={c.CheckType};date_time={c.DateTime};" +
            $"id_offline={c.IdOffline};id_cancel={c.IdCancel};sha256={Convert.ToHexString(SHA256.HashData(c.CheckSign.Span))}";
        var cms = new SignedCms(new ContentInfo(Encoding.UTF8.GetBytes(text)));
        cms.ComputeSignature(new CmsSigner(cert));
        return new() { Status = CheckResponse.Types.Status.Ok, Id = k.Id, DataSign = ByteString.CopyFrom(cms.Encode()) };
    }

    public CheckResponse Add(Check c)
    {
        try { Content(c.CheckSign); }
        catch (CryptographicException e) { return Fail(e.Message); }
        lock (rros)
        {
            var l = Checks(c.RroFn);
            if (c.IdCancel != "" && !l.Exists(k => k.Id == c.IdCancel)) return Fail($"check {c.IdCancel} to cancel not found");
            var kept = new Kept((++lastId).ToString(), c);
            l.Add(kept);
            return Answer(kept);
        }
    }

    public CheckResponse Last(ByteString sign, bool delete)
    {
        string fn;
        try { fn = Rro(sign); }
        catch (CryptographicException e) { return Fail(e.Message); }
        lock (rros)
        {
            var l = Checks(fn);
            if (l.Count == 0) return Fail(delete ? "nothing to delete" : "no checks");
            var k = l[^1];
            if (delete) l.RemoveAt(l.Count - 1);
            return Answer(k);
        }
    }

    public RroInfoResponse Info(string fn)
    {
        lock (rros)
        {
            var l = Checks(fn);
            return l.Count == 0 ? new() { RroFn = fn } : new() { RroFn = fn, LastLocalNumber = l[^1].C.LocalNumber, LastId = l[^1].Id };
        }
    }
}
