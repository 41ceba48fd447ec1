/*
 * Supplies two fixed base URLs, one for an access log server and one for the National Tax Agency's
 * invoice registration lookup web API. Both are exposed as read-only properties on a lazily
 * created shared instance.
 */
namespace CommonData
{
    public class ConstClass
    {
        private static ConstClass _instance;

        private string _server;

        private string _InvoiceServer;

        public ConstClass()
        {
            _server = "http://logserver.example/accesslog/";

            _InvoiceServer = "https://web-api.invoice-kohyo.nta.go.jp/1/";
        }

        public static ConstClass Instance
        {
            get
            {
                // Built on first use; later reads return that same object.
                if (_instance == null)
                {
                    _instance = new ConstClass();
                }
                return _instance;
            }
        }

        public string server
        {
            get
            {
                return _server;
            }
        }

        public string InvoiceServer
        {
            get
            {
                return _InvoiceServer;
            }
        }
    }
}
