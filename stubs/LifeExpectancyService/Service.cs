// Stand-in for the life expectancy web service: answers the SOAP call GetLifeExpectancy(Age, Gender)
// on http://127.0.0.1:<port>/ with a table it computes from a Gompertz-Makeham mortality law.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace LifeExpectancyService
{
    public static class Service
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Ns = "http://www.xignite.com/services/";
        const int Cohort = 100000;
        const int OldestAge = 119;

        public static int Main(string[] args)
        {
            int port;
            if (args.Length != 1 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("Usage: LifeExpectancyService PORT");
                return 1;
            }
            Start(port);
            Console.WriteLine("Listening on http://127.0.0.1:{0}/ ; press Ctrl+C to stop.", port);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Starts answering on 127.0.0.1 at the port, on a background thread.</summary>
        public static HttpListener Start(int port)
        {
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", port));
            listener.Start();
            Thread thread = new Thread(() =>
            {
                while (true)
                {
                    HttpListenerContext context;
                    try
                    {
                        context = listener.GetContext();
                    }
                    catch (Exception)
                    {
                        return; // closed
                    }
                    Answer(context);
                }
            }) { IsBackground = true };
            thread.Start();
            return listener;
        }

        static void Answer(HttpListenerContext context)
        {
            string request = new StreamReader(context.Request.InputStream).ReadToEnd();
            XElement result;
            try
            {
                XElement call = XDocument.Parse(request).Descendants(Ns + "GetLifeExpectancy").Single();
                result = Table(int.Parse(call.Element(Ns + "Age").Value, CultureInfo.InvariantCulture), call.Element(Ns + "Gender").Value);
            }
            catch (Exception)
            {
                result = new XElement(Ns + "GetLifeExpectancyResult", new XElement(Ns + "Outcome", "RequestError"));
            }
            byte[] body = Encoding.UTF8.GetBytes(new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(Soap + "Body", new XElement(Ns + "GetLifeExpectancyResponse", result)))).ToString());
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }

        /// <summary>
        /// From the given age up to the oldest: of a cohort alive at that age, how many are alive at
        /// each age and die in its year. The force of mortality is A + B * c^age, with male and
        /// female parameters; an age outside 0 to the oldest age is a request error.
        /// </summary>
        static XElement Table(int age, string gender)
        {
            if (age < 0 || age > OldestAge || (gender != "Male" && gender != "Female"))
                return new XElement(Ns + "GetLifeExpectancyResult", new XElement(Ns + "Outcome", "RequestError"));
            double a = gender == "Male" ? 0.0005 : 0.0003;
            double b = gender == "Male" ? 0.00004 : 0.00002;
            double c = gender == "Male" ? 1.1 : 1.105;
            XElement table = new XElement(Ns + "ProbabilityToDie");
            int alive = Cohort;
            for (int x = age; x <= OldestAge; x++)
            {
                double q = x == OldestAge ? 1 : 1 - Math.Exp(-(a + b * Math.Pow(c, x) * (c - 1) / Math.Log(c)));
                int dead = (int)Math.Round(alive * q);
                table.Add(new XElement(Ns + "DeathProbability",
                    new XElement(Ns + "Age", x), new XElement(Ns + "Alive", alive), new XElement(Ns + "Dead", dead),
                    new XElement(Ns + "DieThatYear", q.ToString("R", CultureInfo.InvariantCulture))));
                alive -= dead;
            }
            return new XElement(Ns + "GetLifeExpectancyResult", new XElement(Ns + "Outcome", "Success"), table);
        }
    }
}
