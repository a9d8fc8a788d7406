using System;
using System.Data;
using System.Runtime.InteropServices;
using System.Runtime.Remoting.Metadata;

namespace RSDBService1
{
	/// <summary>
	/// Remoting proxy of the server's save service. Calls through a transparent proxy run on the
	/// server; the local body does not.
	/// </summary>
	[Serializable]
	[ComVisible(true)]
	[SoapType(XmlNamespace = "http://schemas.microsoft.com/clr/nsassem/RSDBService1/RSDBService1%2C%20Version%3D2.1.10.160%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull", XmlTypeNamespace = "http://schemas.microsoft.com/clr/nsassem/RSDBService1/RSDBService1%2C%20Version%3D2.1.10.160%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
	public class RSSave1 : MarshalByRefObject
	{
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSSave1/RSDBService1#SaveData")]
        public bool SaveData(DataSet ds)
        {
            return false;
        }
	}
}
