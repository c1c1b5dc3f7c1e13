/*
 * Answers a request with a generated text body that describes the request itself. ProcessRequest
 * numbers the request and writes its method, URL and every header value through formats from the
 * string table. It encodes the text as UTF-8 and calls Continue at once. GetResponseHeaders then
 * reports status 200 and the exact byte length, and ReadResponse copies the buffer out in chunks.
 * responseData and readOffset are per-instance state shared by these calls, so the other two need
 * ProcessRequest to have run first. Cookies are neither read nor stored.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using System.Threading;
using Cef3;
using System.Runtime.CompilerServices;

namespace CefResourceDump
{
    internal sealed partial class RequestDumpHandler : CefResourceHandler
    {
        /// <summary>
        /// Shared by all instances, this counter is incremented atomically, so concurrent requests
        /// still get distinct numbers starting at 1.
        /// </summary>
        static int requestCounter;
        byte[] responseData;
        int readOffset;

        [MethodImpl(MethodImplOptions.NoInlining)] static RequestDumpHandler() { InitializeStatics(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static string LookupString(int id) { return ProcessMessages.StringTable.GetString(id); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool ProcessRequest(CefRequest request,CefCallback callback)
        {
            int requestNumber = Interlocked.Increment(ref requestCounter);
            var builder = new StringBuilder();
            builder.AppendFormat(LookupString(3750), new object[0]);
            builder.AppendFormat(LookupString(3766), requestNumber);
            builder.AppendFormat(LookupString(3870), request.Method);
            builder.AppendFormat(LookupString(3898), request.Url);
            builder.AppendLine();
            builder.AppendLine(LookupString(3920));
            var headers = request.GetHeaderMap();
            var enumerator = headers.GetEnumerator();
            try
            {
                while(enumerator.MoveNext())
                {
                    var name = (string)enumerator.Current;
                    var values = headers.GetValues(name);
                    // A header with several values produces one formatted line per value.
                    for(int i = 0; i < values.Length; i++)
                        builder.AppendFormat(LookupString(3940), name, values[i]);
                }
            }
            finally
            {
                // As in a foreach loop, the enumerator is disposed only when it implements
                // IDisposable.
                var disposable = enumerator as IDisposable;
                if(disposable != null) disposable.Dispose();
            }
            builder.AppendLine();
            builder.AppendFormat(LookupString(3962), new object[0]);
            responseData = Encoding.UTF8.GetBytes(builder.ToString());
            // The whole body is built before Continue is called, so the response is ready
            // immediately.
            callback.Continue();
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void GetResponseHeaders(CefResponse response,out long responseLength,out string redirectUrl)
        {
            response.MimeType = LookupString(3980);
            response.Status = 200;
            response.StatusText = LookupString(4002);

            var headers = new NameValueCollection(StringComparer.InvariantCultureIgnoreCase);
            headers.Add(LookupString(4052), LookupString(4082));
            response.SetHeaderMap(headers);
            // Reporting the exact length tells CEF where the body ends, and a null redirectUrl
            // means no redirect.
            responseLength = responseData.LongLength;
            redirectUrl = null;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool ReadResponse(Stream response,int bytesToRead,out int bytesRead,CefCallback callback)
        {
            // A zero-byte request returns false, which ends the read.
            if(bytesToRead==0)
            {
                bytesRead = 0;
                return false;
            }
            if(readOffset<responseData.Length)
            {
                // With a 1000-byte buffer and 400 bytes requested each time, calls return 400, 400
                // and 200 bytes. The next call returns false once readOffset reaches 1000.
                int count = Math.Min(bytesToRead, responseData.Length - readOffset);
                response.Write(responseData, readOffset, count);
                readOffset += count;
                bytesRead = count;
                return true;
            }
            bytesRead = 0;
            return false;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void InitializeStatics() { Bootstrap.Bootstrap.Initialize(); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool CanGetCookie(CefCookie cookie) { return false; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool CanSetCookie(CefCookie cookie) { return false; }

        /// <summary>
        /// No read is pending, since the data is already in memory, so there is nothing to abort
        /// here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Cancel(){}

        [MethodImpl(MethodImplOptions.NoInlining)]
        public RequestDumpHandler() { InitializeRuntime();RegisterInstance(this); }

        [MethodImpl(MethodImplOptions.NoInlining)] internal static void InitializeRuntime() { Diagnostics.BootstrapHolder.Initialize(); }
    }
}
