using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml;
using Microsoft.SqlServer.Server;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlTypes;
namespace ValreRa.DorviTro
{
    [GeneratedCode("wsdl", "2.0.50727.42"), DesignerCategory("code"), DebuggerStepThrough, WebServiceBinding(Name = "USZipSoap", Namespace = "http://www.webserviceX.NET")]
    public class USZipCodesProxy : SoapHttpClientProtocol
    {

        private SendOrPostCallback GetInfoByZIPOperationCompleted;

        private SendOrPostCallback GetInfoByCityOperationCompleted;

        private SendOrPostCallback GetInfoByStateOperationCompleted;

        private SendOrPostCallback GetInfoByAreaCodeOperationCompleted;

        private GetInfoByZIPCompletedEventHandler GetInfoByZIPCompletedEvent;

        private GetInfoByCityCompletedEventHandler GetInfoByCityCompletedEvent;

        private GetInfoByStateCompletedEventHandler GetInfoByStateCompletedEvent;

        private GetInfoByAreaCodeCompletedEventHandler GetInfoByAreaCodeCompletedEvent;

        public USZipCodesProxy()
        {
            base.Url = "http://www.webservicex.net/uszip.asmx";
        }

        public event GetInfoByZIPCompletedEventHandler GetInfoByZIPCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                GetInfoByZIPCompletedEvent = (GetInfoByZIPCompletedEventHandler)Delegate.Combine(GetInfoByZIPCompletedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                GetInfoByZIPCompletedEvent = (GetInfoByZIPCompletedEventHandler)Delegate.Remove(GetInfoByZIPCompletedEvent, value);
            }
        }

        public event GetInfoByCityCompletedEventHandler GetInfoByCityCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                GetInfoByCityCompletedEvent = (GetInfoByCityCompletedEventHandler)Delegate.Combine(GetInfoByCityCompletedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                GetInfoByCityCompletedEvent = (GetInfoByCityCompletedEventHandler)Delegate.Remove(GetInfoByCityCompletedEvent, value);
            }
        }

        public event GetInfoByStateCompletedEventHandler GetInfoByStateCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                GetInfoByStateCompletedEvent = (GetInfoByStateCompletedEventHandler)Delegate.Combine(GetInfoByStateCompletedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                GetInfoByStateCompletedEvent = (GetInfoByStateCompletedEventHandler)Delegate.Remove(GetInfoByStateCompletedEvent, value);
            }
        }

        public event GetInfoByAreaCodeCompletedEventHandler GetInfoByAreaCodeCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                GetInfoByAreaCodeCompletedEvent = (GetInfoByAreaCodeCompletedEventHandler)Delegate.Combine(GetInfoByAreaCodeCompletedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                GetInfoByAreaCodeCompletedEvent = (GetInfoByAreaCodeCompletedEventHandler)Delegate.Remove(GetInfoByAreaCodeCompletedEvent, value);
            }
        }

        [SoapDocumentMethod("http://www.webserviceX.NET/GetInfoByZIP", RequestNamespace = "http://www.webserviceX.NET", ResponseNamespace = "http://www.webserviceX.NET", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public XmlNode GetInfoByZIP(string USZip)
        {
            object[] results = Invoke("GetInfoByZIP", new object[]
            {
                USZip
            });
            return (XmlNode)results[0];
        }

        public IAsyncResult BeginGetInfoByZIP(string USZip, AsyncCallback callback, object asyncState)
        {
            return BeginInvoke("GetInfoByZIP", new object[]
            {
                USZip
            }, callback, asyncState);
        }

        public XmlNode EndGetInfoByZIP(IAsyncResult asyncResult)
        {
            object[] results = EndInvoke(asyncResult);
            return (XmlNode)results[0];
        }

        public void GetInfoByZIPAsync(string USZip)
        {
            GetInfoByZIPAsync(USZip, null);
        }

        public void GetInfoByZIPAsync(string USZip, object userState)
        {
            if (GetInfoByZIPOperationCompleted == null)
            {
                GetInfoByZIPOperationCompleted = new SendOrPostCallback(OnGetInfoByZIPOperationCompleted);
            }
            InvokeAsync("GetInfoByZIP", new object[]
            {
                USZip
            }, GetInfoByZIPOperationCompleted, userState);
        }

        private void OnGetInfoByZIPOperationCompleted(object arg)
        {
            if (GetInfoByZIPCompletedEvent != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                GetInfoByZIPCompletedEvent(this, new GetInfoByZIPCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://www.webserviceX.NET/GetInfoByCity", RequestNamespace = "http://www.webserviceX.NET", ResponseNamespace = "http://www.webserviceX.NET", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public XmlNode GetInfoByCity(string USCity)
        {
            object[] results = Invoke("GetInfoByCity", new object[]
            {
                USCity
            });
            return (XmlNode)results[0];
        }

        public IAsyncResult BeginGetInfoByCity(string USCity, AsyncCallback callback, object asyncState)
        {
            return BeginInvoke("GetInfoByCity", new object[]
            {
                USCity
            }, callback, asyncState);
        }

        public XmlNode EndGetInfoByCity(IAsyncResult asyncResult)
        {
            object[] results = EndInvoke(asyncResult);
            return (XmlNode)results[0];
        }

        public void GetInfoByCityAsync(string USCity)
        {
            GetInfoByCityAsync(USCity, null);
        }

        public void GetInfoByCityAsync(string USCity, object userState)
        {
            if (GetInfoByCityOperationCompleted == null)
            {
                GetInfoByCityOperationCompleted = new SendOrPostCallback(OnGetInfoByCityOperationCompleted);
            }
            InvokeAsync("GetInfoByCity", new object[]
            {
                USCity
            }, GetInfoByCityOperationCompleted, userState);
        }

        private void OnGetInfoByCityOperationCompleted(object arg)
        {
            if (GetInfoByCityCompletedEvent != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                GetInfoByCityCompletedEvent(this, new GetInfoByCityCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://www.webserviceX.NET/GetInfoByState", RequestNamespace = "http://www.webserviceX.NET", ResponseNamespace = "http://www.webserviceX.NET", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public XmlNode GetInfoByState(string USState)
        {
            object[] results = Invoke("GetInfoByState", new object[]
            {
                USState
            });
            return (XmlNode)results[0];
        }

        public IAsyncResult BeginGetInfoByState(string USState, AsyncCallback callback, object asyncState)
        {
            return BeginInvoke("GetInfoByState", new object[]
            {
                USState
            }, callback, asyncState);
        }

        public XmlNode EndGetInfoByState(IAsyncResult asyncResult)
        {
            object[] results = EndInvoke(asyncResult);
            return (XmlNode)results[0];
        }

        public void GetInfoByStateAsync(string USState)
        {
            GetInfoByStateAsync(USState, null);
        }

        public void GetInfoByStateAsync(string USState, object userState)
        {
            if (GetInfoByStateOperationCompleted == null)
            {
                GetInfoByStateOperationCompleted = new SendOrPostCallback(OnGetInfoByStateOperationCompleted);
            }
            InvokeAsync("GetInfoByState", new object[]
            {
                USState
            }, GetInfoByStateOperationCompleted, userState);
        }

        private void OnGetInfoByStateOperationCompleted(object arg)
        {
            if (GetInfoByStateCompletedEvent != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                GetInfoByStateCompletedEvent(this, new GetInfoByStateCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://www.webserviceX.NET/GetInfoByAreaCode", RequestNamespace = "http://www.webserviceX.NET", ResponseNamespace = "http://www.webserviceX.NET", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public XmlNode GetInfoByAreaCode(string USAreaCode)
        {
            object[] results = Invoke("GetInfoByAreaCode", new object[]
            {
                USAreaCode
            });
            return (XmlNode)results[0];
        }

        public IAsyncResult BeginGetInfoByAreaCode(string USAreaCode, AsyncCallback callback, object asyncState)
        {
            return BeginInvoke("GetInfoByAreaCode", new object[]
            {
                USAreaCode
            }, callback, asyncState);
        }

        public XmlNode EndGetInfoByAreaCode(IAsyncResult asyncResult)
        {
            object[] results = EndInvoke(asyncResult);
            return (XmlNode)results[0];
        }

        public void GetInfoByAreaCodeAsync(string USAreaCode)
        {
            GetInfoByAreaCodeAsync(USAreaCode, null);
        }

        public void GetInfoByAreaCodeAsync(string USAreaCode, object userState)
        {
            if (GetInfoByAreaCodeOperationCompleted == null)
            {
                GetInfoByAreaCodeOperationCompleted = new SendOrPostCallback(OnGetInfoByAreaCodeOperationCompleted);
            }
            InvokeAsync("GetInfoByAreaCode", new object[]
            {
                USAreaCode
            }, GetInfoByAreaCodeOperationCompleted, userState);
        }

        private void OnGetInfoByAreaCodeOperationCompleted(object arg)
        {
            if (GetInfoByAreaCodeCompletedEvent != null)
            {
                InvokeCompletedEventArgs invokeCompletedEventArgs = (InvokeCompletedEventArgs)arg;
                GetInfoByAreaCodeCompletedEvent(this, new GetInfoByAreaCodeCompletedEventArgs(invokeCompletedEventArgs.Results, invokeCompletedEventArgs.Error, invokeCompletedEventArgs.Cancelled, invokeCompletedEventArgs.UserState));
            }
        }

        public new void CancelAsync(object userState)
        {
            base.CancelAsync(userState);
        }
    }
    [GeneratedCode("wsdl", "2.0.50727.42"), DesignerCategory("code"), DebuggerStepThrough]
    public class GetInfoByZIPCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetInfoByZIPCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (XmlNode)this.results[0];
            }
        }
    }
    [GeneratedCode("wsdl", "2.0.50727.42"), DesignerCategory("code"), DebuggerStepThrough]
    public class GetInfoByCityCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetInfoByCityCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (XmlNode)this.results[0];
            }
        }
    }
    [GeneratedCode("wsdl", "2.0.50727.42"), DesignerCategory("code"), DebuggerStepThrough]
    public class GetInfoByStateCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetInfoByStateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (XmlNode)this.results[0];
            }
        }
    }
    [GeneratedCode("wsdl", "2.0.50727.42"), DesignerCategory("code"), DebuggerStepThrough]
    public class GetInfoByAreaCodeCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal GetInfoByAreaCodeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public XmlNode Result
        {
            get
            {
                base.RaiseExceptionIfNecessary();
                return (XmlNode)this.results[0];
            }
        }
    }
    [GeneratedCode("wsdl", "2.0.50727.42")]
    public delegate void GetInfoByZIPCompletedEventHandler(object sender, GetInfoByZIPCompletedEventArgs e);
    [GeneratedCode("wsdl", "2.0.50727.42")]
    public delegate void GetInfoByCityCompletedEventHandler(object sender, GetInfoByCityCompletedEventArgs e);
    [GeneratedCode("wsdl", "2.0.50727.42")]
    public delegate void GetInfoByStateCompletedEventHandler(object sender, GetInfoByStateCompletedEventArgs e);
    [GeneratedCode("wsdl", "2.0.50727.42")]
    public delegate void GetInfoByAreaCodeCompletedEventHandler(object sender, GetInfoByAreaCodeCompletedEventArgs e);
}
namespace ValreRa.DorviTro
{
    public class USZipCodes
    {
        private static USZipCodesProxy msobjProxy;

        [Microsoft.SqlServer.Server.SqlProcedure]
        public static SqlInt32 GetInfoByState(string USstate, out SqlXml XMLInfo, out SqlString Message, out SqlString Exception_ErrorMessage)
        {
            SqlInt32 result;
            XMLInfo = SqlXml.Null;
            Exception_ErrorMessage = SqlString.Null;
            try
            {
                if (Operators.CompareString(USstate, null, false) == 0)
                {
                    throw new Exception("USstate input parameter required.");
                }
                USZipCodes.msobjProxy = new USZipCodesProxy();
                string outerXml = USZipCodes.msobjProxy.GetInfoByState(USstate).OuterXml;
                if (Operators.CompareString(outerXml, "", false) != 0)
                {
                    XmlTextReader reader = new XmlTextReader(new StringReader(outerXml));
                    reader.XmlResolver = null;
                    XMLInfo = new SqlXml(reader);
                    Message = "OK";
                    result = 1;
                }
                else
                {
                    throw new Exception("No data returned.");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception error = ex;
                Message = "Error";
                Exception_ErrorMessage = error.Message;
                result = -1;
                ProjectData.ClearProjectError();
            }
            return result;
        }

        [Microsoft.SqlServer.Server.SqlProcedure]
        public static SqlInt32 GetInfoByZipCode(string USzipcode, out SqlXml XMLInfo, out SqlString Message, out SqlString Exception_ErrorMessage)
        {
            SqlInt32 result;
            XMLInfo = SqlXml.Null;
            Exception_ErrorMessage = SqlString.Null;
            try
            {
                if (Operators.CompareString(USzipcode, null, false) == 0)
                {
                    throw new Exception("USzipcode input parameter required.");
                }
                USZipCodesProxy proxy = new USZipCodesProxy();
                string outerXml = proxy.GetInfoByZIP(USzipcode).OuterXml;
                if (Operators.CompareString(outerXml, "", false) != 0)
                {
                    XmlTextReader reader = new XmlTextReader(new StringReader(outerXml));
                    reader.XmlResolver = null;
                    XMLInfo = new SqlXml(reader);
                    Message = "OK";
                    result = 1;
                }
                else
                {
                    throw new Exception("No data returned.");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception error = ex;
                Message = "Error";
                Exception_ErrorMessage = error.Message;
                result = -1;
                ProjectData.ClearProjectError();
            }
            return result;
        }

        [Microsoft.SqlServer.Server.SqlProcedure]
        public static SqlInt32 GetInfoByCity(string UScity, out SqlXml XMLInfo, out SqlString Message, out SqlString Exception_ErrorMessage)
        {
            SqlInt32 result;
            XMLInfo = SqlXml.Null;
            Exception_ErrorMessage = SqlString.Null;
            try
            {
                if (Operators.CompareString(UScity, null, false) == 0)
                {
                    throw new Exception("UScity input parameter required.");
                }
                USZipCodesProxy proxy = new USZipCodesProxy();
                string outerXml = proxy.GetInfoByCity(UScity).OuterXml;
                if (Operators.CompareString(outerXml, "", false) != 0)
                {
                    XmlTextReader reader = new XmlTextReader(new StringReader(outerXml));
                    reader.XmlResolver = null;
                    XMLInfo = new SqlXml(reader);
                    Message = "OK";
                    result = 1;
                }
                else
                {
                    throw new Exception("No data returned.");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception error = ex;
                Message = "Error";
                Exception_ErrorMessage = error.Message;
                result = -1;
                ProjectData.ClearProjectError();
            }
            return result;
        }

        [Microsoft.SqlServer.Server.SqlProcedure]
        public static SqlInt32 GetInfoByAreaCode(string USareacode, out SqlXml XMLInfo, out SqlString Message, out SqlString Exception_ErrorMessage)
        {
            SqlInt32 result;
            XMLInfo = SqlXml.Null;
            Exception_ErrorMessage = SqlString.Null;
            try
            {
                if (Operators.CompareString(USareacode, null, false) == 0)
                {
                    throw new Exception("USareacode input parameter required.");
                }
                USZipCodesProxy proxy = new USZipCodesProxy();
                string outerXml = proxy.GetInfoByAreaCode(USareacode).OuterXml;
                if (Operators.CompareString(outerXml, "", false) != 0)
                {
                    XmlTextReader reader = new XmlTextReader(new StringReader(outerXml));
                    reader.XmlResolver = null;
                    XMLInfo = new SqlXml(reader);
                    Message = "OK";
                    result = 1;
                }
                else
                {
                    throw new Exception("No data returned.");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception error = ex;
                Message = "Error";
                Exception_ErrorMessage = error.Message;
                result = -1;
                ProjectData.ClearProjectError();
            }
            return result;
        }
    }
}
