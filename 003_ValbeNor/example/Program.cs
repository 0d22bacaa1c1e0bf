// Example host of Prro: runs its calls against the service at SERVER_URL and prints what each gives.
using ValbeNor;

if (args.Length < 3)
{
    Console.WriteLine("usage: example SERVER_URL RRO_FN SIGNED_FILE [HTTP_URL (default: SERVER_URL's port + 1)]");
    return 1;
}
var p = new Prro { urlDPS = args[0], rro_fn = args[1] };
string file = args[2], http = args.Length > 3 ? args[3] : new UriBuilder(args[0]) { Port = new Uri(args[0]).Port + 1 }.Uri.ToString();
long now = DateTimeOffset.Now.ToUnixTimeMilliseconds();

Console.WriteLine($"Init: {p.Init()}");
// The arguments are the time now, the signed file, type 1, local number 1, no offline id, and true
// to get a receipt file back.
Show("SendChk", p.SendChk(now, file, 1, 1, "", true));
Show("LastChk", p.LastChk(file));
Console.WriteLine($"infoRro: {p.infoRro(file)}");
Console.WriteLine($"Ping: {p.Ping(now, file)} Status={p.Status}");
Show("delLastChk", p.delLastChk(file));
Console.WriteLine($"SendRequest POST: {p.SendRequest("POST", http, "application/octet-stream", file)}");
Console.WriteLine($"SendRequest GET: {p.SendRequest("GET", http + "?rro_fn=" + Uri.EscapeDataString(args[1]))}");
return 0;

// Prints the Prro state after a call and the receipt's size, then deletes the receipt; an empty
// path means no receipt was written.
void Show(string call, string receipt)
{
    Console.WriteLine($"{call}: Status={p.Status} idCheck={p.idCheck} errorMessage={p.errorMessage} receipt file: " +
        (receipt == "" ? "none" : new FileInfo(receipt).Length + " bytes"));
    if (receipt != "") File.Delete(receipt);
}
