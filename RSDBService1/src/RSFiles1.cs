/*
 * Defines a remotable class whose methods, as shown, ignore their arguments and return fixed
 * values: null for strings, byte arrays, tables, lists and data sets, false for booleans and 0 for
 * the count. Because it inherits MarshalByRefObject, .NET Remoting clients reach an instance
 * through a proxy instead of receiving a copy. The SoapType and SoapMethod attributes fix the XML
 * namespaces and SOAPAction values used when calls travel as SOAP messages. No state is held or
 * shared, so methods can be called in any order.
 */
using System;
using System.Data;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.Remoting.Metadata;

namespace RSDBService1
{
	/// <summary>
	/// ComVisible also lets COM clients create and call this class alongside remoting clients.
	/// </summary>
	[Serializable]
	[ComVisible(true)]
	[SoapType(XmlNamespace = "http://schemas.microsoft.com/clr/nsassem/RSDBService1/RSDBService1%2C%20Version%3D2.1.10.160%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull", XmlTypeNamespace = "http://schemas.microsoft.com/clr/nsassem/RSDBService1/RSDBService1%2C%20Version%3D2.1.10.160%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
	public class RSFiles1 : MarshalByRefObject
	{
        /// <summary>
        /// The SoapAction string is the header value that identifies this method in a SOAP request,
        /// so each method carries its own distinct action.
        /// </summary>
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetFileAsString")]
        public string GetFileAsString(string FileRef)
        {
            // Returns null for any FileRef, including null or empty, so callers cannot tell a
            // missing file from an empty one.
            return null;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#SaveStringToFile")]
        public bool SaveStringToFile(string sText, string FileRef)
        {
            return false;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#SaveFile")]
        public bool SaveFile(string FileRef, byte[] Content)
        {
            // Content is never read; false comes back whether the array is null, empty or full.
            return false;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetFile")]
        public byte[] GetFile(string FileRef)
        {
            return null;
        }

        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#FileExists")]
        public bool FileExists(string Filename)
        {
            return false;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#DeleteFile")]
        public bool DeleteFile(string Filename)
        {
           return false;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#MoveFile")]
        public bool MoveFile(string Source, string Target)
        {
            // Neither path is examined, so the result is false even when Source equals Target.
            return false;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#Ping")]
        public string Ping()
        {
            return null;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetCVList")]
        public DataTable GetCVList(string Selection)
        {
            return null;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetCVsCount")]
        public int GetCVsCount()
        {
            // Returns 0, which matches GetCVList returning null rather than a table with rows.
            return 0;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetTemplatesList")]
        public ArrayList GetTemplatesList(string folder)
        {
            return null;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetDataSet")]
        public DataSet GetDataSet(string FileRef)
        {
            return null;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#SaveDataSet")]
        public bool SaveDataSet(string FileRef, DataSet ds)
        {
                // ds is neither read nor stored, so false is returned for any input.
                return false;
        }
        [SoapMethod(SoapAction = "http://schemas.microsoft.com/clr/nsassem/RSDBService1.RSFiles1/RSDBService1#GetStringKey")]
        public string GetStringKey()
        {
                // Takes no input and returns null, so callers must handle a missing key.
                return null;
        }
	}
}
