using System;
using Grpc.Net.Client;
using Com.Programika.Rro.Ws.Chk;
using Google.Protobuf;
using System.IO;
using System.Net.Http.Headers;
using System.Net.Http;
using System.Runtime.InteropServices;

namespace ValbeNor
{
    /// <summary>
    /// Клиент для подключению к ДПС
    /// API: @"https://cabinet.tax.gov.ua:9443"
    /// com.programika.rro.ws.chk.proto Структура пакетов
    /// Отправить чек
    /// string SendChk(long Date_Time, string cFileName, int nCheck_Type, int Local_Number, string id_Offline = "", Boolean bRetDadaSign = false, string id_Cancel = "")
    /// Отправка запросов на сервер с помощью HTTP (POST или GET)
    /// string SendRequest(string cMethod, string url, string cContentType = "", string fileName = "")
    /// Пинг
    /// Boolean Ping(Int64 Date_Time, string cFileName)
    /// </summary>
    [Guid("1A9AA2EC-8245-40A9-BD0E-0479F9004FBD")]
    [ComVisible(true)]
    public class Prro
    {
        public string rro_fn = "";
        /// <summary>
        /// Upper-case name of the last response status, or empty when the call failed or has not
        /// been made.
        /// </summary>
        public string Status = "";
        public string idCheck = "";
        public string errorMessage = "";
        public string urlDPS = "";
        private GrpcChannel channel;
        private ChkIncomeService.ChkIncomeServiceClient client;
        /// <summary>
        /// Инициализация соединения с ДПС
        /// </summary>
        public Boolean Init()
        {
            bool result = true;
            // urlDPS must be set before calling; an empty or malformed address makes this step
            // fail.
            try
            {
                channel = GrpcChannel.ForAddress(urlDPS);
            }
            catch
            {
                result = false;
            }
            // Each step's failure is reported only through the false result, never as an
            // exception.
            try
            {
                client = new ChkIncomeService.ChkIncomeServiceClient(channel);
            }
            catch
            {
                result = false;
            }
            return result;
        }
        /// <summary>
        /// получить последнюю квитанцию, в случае неуспешности - вернуть пустое имя файла, информация об ошибке в поле errorMessage
        /// </summary>
        /// <param name="cFileName">Файл кассира</param>
        public string LastChk(string cFileName)
        {
            Status = "";
            idCheck = "";
            errorMessage = "";
            string fileNameCheck = "";
            // Opened outside the try, so a missing or locked file throws to the caller instead of
            // returning an empty name.
            using (FileStream fsSource = File.OpenRead(cFileName))
            {
                try
                {
                    // Any gRPC or network error is swallowed below; Status then stays empty and
                    // the method returns an empty name.
                    var res2 = client.lastChk(new CheckRequest { RroFnSign = ByteString.FromStream(fsSource) });
                    // Status holds the enum name in upper case, for example OK.
                    Status = res2.Status.ToString().ToUpper();
                    errorMessage = res2.ErrorMessage;
                    idCheck = res2.Id;

                    if (res2.Status == CheckResponse.Types.Status.Ok)
                    {
                        // A new temp file is created per successful call; the caller must delete
                        // it.
                        fileNameCheck = System.IO.Path.GetTempFileName();
                        using (FileStream fsDest = File.Create(fileNameCheck))
                        {
                            res2.DataSign.WriteTo(fsDest);
                        }
                    }
                }
                catch
                {
                }

                return fileNameCheck;
            }
        }
        /// <summary>
        /// получить информацию о РРО, в случае неуспешности вернуть пустой ответ
        /// </summary>
        /// <param name="cFileName">Файл кассира</param>
        public RroInfoResponse infoRro(string cFileName)
        {
            using (FileStream fsSource = File.OpenRead(cFileName))
            {
                try
                {
                    // On failure an empty default message is returned, so callers cannot tell an
                    // error from an empty answer.
                    return client.infoRro(new CheckRequest { RroFnSign = ByteString.FromStream(fsSource) });
                }
                catch
                {
                    return new RroInfoResponse();
                }
            }
        }
        /// <summary>
        /// удалить (не отправлять) последний чек, в случае неуспешности - вернуть пустое имя файла, информация об ошибке в поле errorMessage
        /// </summary>
        /// <param name="cFileName">Файл кассира</param>
        public string delLastChk(string cFileName)
        {

            Status = "";
            idCheck = "";
            errorMessage = "";
            string fileNameCheck = "";

            // Opened outside the try, so a missing or locked file throws to the caller.
            using (FileStream fsSource = File.OpenRead(cFileName))
            {
                try
                {
                    var res2 = client.delLastChk(new CheckRequest { RroFnSign = ByteString.FromStream(fsSource) });
                    Status = res2.Status.ToString().ToUpper();
                    errorMessage = res2.ErrorMessage;
                    idCheck = res2.Id;

                    // Only an Ok result produces a file; errorMessage carries the reason
                    // otherwise.
                    if (res2.Status == CheckResponse.Types.Status.Ok)
                    {
                        fileNameCheck = System.IO.Path.GetTempFileName();
                        using (FileStream fsDest = File.Create(fileNameCheck))
                        {
                            res2.DataSign.WriteTo(fsDest);
                        }
                    }
                }
                catch
                {
                }

                return fileNameCheck;
            }
        }
        /// <summary>
        /// Отправка чека в ДПС
        /// </summary>
        /// <param name="Date_Time">дата и время</param>
        /// <param name="cFileName">Файл кассира</param>
        /// <param name="nCheck_Type">Тип чека: unknown = 0 chk = 1 zreport = 2 servicechk =3</param>
        /// <param name="Local_Number">Локальный номер</param>
        /// <param name="id_Offline">идентификатор офлайн-сессии, поле не обязательное</param>
        /// <param name="bRetDadaSign">флаг, нужно или нет сохранять квитанцию ДПС в файл (по умолчанию - не нужно)</param>
        /// <param name="id_Cancel">номер чека, которий нужно аннулировать</param>
        /// <returns>имя временного файла с квитанцией или пустая строка</returns>
        public string SendChk(long Date_Time, string cFileName, int nCheck_Type, int Local_Number, string id_Offline = "", Boolean bRetDadaSign = false, string id_Cancel = "")
        {
            Status = "";
            idCheck = "";
            errorMessage = "";
            string fileNameCheck = "";

            using (FileStream fsDataSign = File.OpenRead(cFileName))
            {
                Check.Types.Type e_Check_Type=Check.Types.Type.Unknown;
                switch (nCheck_Type)
                {
                    case 0:
                        e_Check_Type = Check.Types.Type.Unknown;
                        break;
                    case 1:
                        e_Check_Type = Check.Types.Type.Chk;
                        break;
                    case 2:
                        e_Check_Type = Check.Types.Type.Zreport;
                        break;
                    case 3:
                        e_Check_Type = Check.Types.Type.Servicechk;
                        break;
                    // Values outside 0 to 3 are sent as Unknown.
                    default:
                        break;
                }
                try
                {
                    // Needs Init to have succeeded and rro_fn to be set first.
                    var res = client.sendChkV2(new Check
                    {
                        RroFn = rro_fn,
                        DateTime = Date_Time,
                        CheckSign = ByteString.FromStream(fsDataSign),
                        CheckType = e_Check_Type,
                        LocalNumber = Local_Number,
                        IdOffline = id_Offline,
                        IdCancel = id_Cancel
                    });
                    Status = res.Status.ToString().ToUpper();
                    idCheck = res.Id;
                    errorMessage = res.ErrorMessage;
                    // A receipt file is written only when the status is Ok, bRetDadaSign is set
                    // and the response carries data.
                    if ((res.Status == CheckResponse.Types.Status.Ok) && bRetDadaSign && (!res.DataSign.IsEmpty))
                    {
                        // The caller owns this temp file and must delete it after reading.
                        fileNameCheck = System.IO.Path.GetTempFileName();
                        using (FileStream fsDest = File.Create(fileNameCheck))
                        {
                            res.DataSign.WriteTo(fsDest);
                        }
                    }
                }
                catch
                {
                }

                return fileNameCheck;
            }
        }
        /// <summary>
        /// Пинг (проверка готовности к работе) - true, если обмен прошел успешно
        /// </summary>
        /// <param name="Date_Time">дата и время</param>
        /// <param name="cFileName">Файл кассира с подписью</param>
        public Boolean Ping(Int64 Date_Time, string cFileName)
        {
            Boolean bRet = true;
            Status = "";
            idCheck = "";

            using (FileStream fsSource = File.OpenRead(cFileName))
            {
                try
                {
                    var response = client.ping(new Check
                    {
                        RroFn = rro_fn,
                        DateTime = Date_Time,
                        CheckSign = ByteString.FromStream(fsSource),
                        CheckType = Check.Types.Type.Servicechk,
                        LocalNumber = Int32.MaxValue
                    }, deadline: DateTime.UtcNow.AddSeconds(5));
                    // Only an Ok status counts as ready; any other status or exception gives
                    // false.
                    bRet = (response.Status == CheckResponse.Types.Status.Ok);
                    Status = response.Status.ToString().ToUpper();
                }
                catch
                {
                    bRet = false;
                }

                return bRet;
            }
        }
        /// <summary>
        /// Отправка запроса на сервер с помощью HTTP (POST с содержимым файла или GET)
        /// </summary>
        /// <param name="cMethod">POST</param>
        /// <param name="url">API: https://cabinet.tax.gov.ua:9443</param>
        /// <param name="cContentType">application/octet-stream</param>
        /// <param name="fileName">Файл кассира</param>
        public string SendRequest(string cMethod, string url, string cContentType="", string fileName = "")
        {
            HttpClient httpClient = new HttpClient();
            HttpResponseMessage postAsync;
            if (cMethod.ToUpper() == "POST")
            {
                httpClient.DefaultRequestHeaders.Accept.Clear();
                httpClient.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue(cContentType));

                using (FileStream fileStream = File.OpenRead(fileName))
                {
                    StreamContent streamContent = new StreamContent(fileStream);
                    streamContent.Headers.ContentType = new MediaTypeHeaderValue(cContentType);
                    // Blocking on Result keeps the file stream open until the whole body has been
                    // sent; the using block disposes it only after that.
                    postAsync = httpClient.PostAsync(url, streamContent).Result;
                }
            }
            else
            {
                // Any method other than POST, in any letter case, sends a GET, and then
                // cContentType and fileName are ignored.
                postAsync = httpClient.GetAsync(url).Result;
            }
            // The body is returned whatever the HTTP status code, so an error page comes back as
            // an ordinary string.
            return postAsync.Content.ReadAsStringAsync().Result;
        }
        /// <summary>
        /// Test
        /// </summary>
        public string Test()
        {
            // Exceptions here reach the caller, unlike in the other calls; the channel field is
            // replaced, while client keeps the channel from Init.
            channel = GrpcChannel.ForAddress("https://cabinet.tax.gov.ua:9443");
            return new ChkIncomeService.ChkIncomeServiceClient(channel).sendChkV2(new Check
            {
                RroFn = "1",
                CheckType = Check.Types.Type.Servicechk,
                LocalNumber = Int32.MaxValue
            }).ToString();
        }
    }
}
