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
        /// Shared by every handler instance and raised only through Interlocked, so requests
        /// handled on different threads still get distinct numbers, the first being 1.
        /// </summary>
        static int requestCounter;
        /// <summary>
        /// UTF-8 bytes of the whole page, built once in ProcessRequest; GetResponseHeaders reports
        /// its length and ReadResponse streams from it.
        /// </summary>
        object responseData;
        /// <summary>
        /// Count of bytes of responseData already written out; it only grows.
        /// </summary>
        int readOffset;

        [MethodImpl(MethodImplOptions.NoInlining)] static RequestDumpHandler() { InitializeStatics(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object LookupString(int id) { return ProcessMessages.StringTable.CXBQFN4CDs(id); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object AppendFormatWithArray(object builder,object format,object args) { return ((StringBuilder)builder).AppendFormat((string)format, (object[])args); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object AppendFormatSingle(object builder,object format,object arg) { return ((StringBuilder)builder).AppendFormat((string)format, arg); }

        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetRequestMethod(object request) { return ((CefRequest)request).Method; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetRequestUrl(object request) { return ((CefRequest)request).Url; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object AppendNewLine(object builder) { return ((StringBuilder)builder).AppendLine(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object AppendLineText(object builder,object text) { return ((StringBuilder)builder).AppendLine((string)text); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetRequestHeaderMap(object request) { return ((CefRequest)request).GetHeaderMap(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetHeaderEnumerator(object collection) { return ((NameObjectCollectionBase)collection).GetEnumerator(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetCurrentItem(object enumerator) { return ((System.Collections.IEnumerator)enumerator).Current; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetHeaderValues(object collection,object name) { return ((NameValueCollection)collection).GetValues((string)name); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object AppendFormatPair(object builder,object format,object first,object second) { return ((StringBuilder)builder).AppendFormat((string)format, first,second); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static bool AdvanceEnumerator(object enumerator) { return ((System.Collections.IEnumerator)enumerator).MoveNext(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void DisposeEnumerator(object disposable) { ((IDisposable)disposable).Dispose(); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetUtf8Encoding() { return Encoding.UTF8; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetUtf8Bytes(object encoding,object text) { return ((Encoding)encoding).GetBytes((string)text); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void ContinueCallback(object callback) { ((CefCallback)callback).Continue(); }

        [MethodImpl(MethodImplOptions.NoInlining)] internal static void SetMimeType(object response,object mimeType) { ((CefResponse)response).MimeType = (string)mimeType; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void SetStatusCode(object response,int status) { ((CefResponse)response).Status = status; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void SetStatusText(object response,object statusText) { ((CefResponse)response).StatusText = (string)statusText; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static object GetInvariantIgnoreCaseComparer() { return StringComparer.InvariantCultureIgnoreCase; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void AddHeader(object collection,object name,object value) { ((NameValueCollection)collection).Add((string)name, (string)value); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void SetResponseHeaderMap(object response,object headers) { ((CefResponse)response).SetHeaderMap((NameValueCollection)headers); }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static long GetLongLength(object array) { return ((Array)array).LongLength; }
        [MethodImpl(MethodImplOptions.NoInlining)] internal static void WriteToStream(object stream,object buffer,int offset,int count) { ((Stream)stream).Write((byte[])buffer, offset,count); }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool ProcessRequest(CefRequest request,CefCallback callback)
        {
            int requestNumber = Interlocked.Increment(ref requestCounter);
            var builder = new StringBuilder();
            // An empty argument array means this format string must hold no placeholders, or
            // AppendFormat throws FormatException.
            AppendFormatWithArray(builder, LookupString(3750), new object[0]);
            AppendFormatSingle(builder, LookupString(3766), requestNumber);
            AppendFormatSingle(builder, LookupString(3870), GetRequestMethod(request));
            AppendFormatSingle(builder, LookupString(3898), GetRequestUrl(request));
            AppendNewLine(builder);
            AppendLineText(builder, LookupString(3920));
            // A header name sent several times keeps all its values, so one line is written per
            // value, not per name.
            var headers = (NameValueCollection)GetRequestHeaderMap(request);
            var enumerator = (System.Collections.IEnumerator)GetHeaderEnumerator(headers);
            try
            {
                while(AdvanceEnumerator(enumerator))
                {
                    var name = (string)GetCurrentItem(enumerator);
                    var values = (string[])GetHeaderValues(headers, name);
                    for(int i = 0; i < values.Length; i++)
                        AppendFormatPair(builder, LookupString(3940), name, values[i]);
                }
            }
            finally
            {
                // The enumerator is disposed even when reading a header throws, and only if it
                // implements IDisposable.
                var disposable = enumerator as IDisposable;
                if(disposable != null) DisposeEnumerator(disposable);
            }
            AppendNewLine(builder);
            AppendFormatWithArray(builder, LookupString(3962), new object[0]);
            // The page is fully encoded before Continue, so the length reported next is final; it
            // counts bytes, not characters, as a non-ASCII character takes two to four bytes.
            responseData = GetUtf8Bytes(GetUtf8Encoding(), builder.ToString());
            // Continue is called before returning true, so the headers are asked for at once with
            // no asynchronous wait.
            ContinueCallback(callback);
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void GetResponseHeaders(CefResponse response,out long responseLength,out string redirectUrl)
        {
            SetMimeType(response, LookupString(3980));
            SetStatusCode(response, 200);
            SetStatusText(response, LookupString(4002));

            // Header names are matched without regard to case.
            var headers = new NameValueCollection((System.Collections.IEqualityComparer)GetInvariantIgnoreCaseComparer());
            AddHeader(headers, LookupString(4052), LookupString(4082));
            SetResponseHeaderMap(response, headers);
            // The length is the byte count of responseData, which must already be set by
            // ProcessRequest.
            responseLength = GetLongLength(responseData);
            // A null redirect address leaves the request at its own address.
            redirectUrl = null;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool ReadResponse(Stream response,int bytesToRead,out int bytesRead,CefCallback callback)
        {
            // Returning false with zero bytes ends the response.
            if(bytesToRead==0)
            {
                bytesRead = 0;
                return false;
            }
            if(readOffset<((Array)responseData).Length)
            {
                // Sends at most bytesToRead bytes; a 10,000-byte page read in 4,096-byte chunks
                // goes out as 4,096, 4,096 and 1,808, and the fourth call returns false.
                int count = Math.Min(bytesToRead, ((Array)responseData).Length - readOffset);
                WriteToStream(response, responseData, readOffset, count);
                readOffset += count;
                bytesRead = count;
                return true;
            }
            bytesRead = 0;
            return false;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void InitializeStatics() { Bootstrap.Bootstrap.kLjw4iIsCLsZtxc4lksN0j(); }

        /// <summary>
        /// Cookies are neither sent with these requests nor stored from their responses.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool CanGetCookie(CefCookie cookie) { return false; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override bool CanSetCookie(CefCookie cookie) { return false; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Cancel(){}

        [MethodImpl(MethodImplOptions.NoInlining)]
        public RequestDumpHandler() { InitializeRuntime();rx6TlA4J5ROlkH7HZ98(this); }

        [MethodImpl(MethodImplOptions.NoInlining)] internal static void InitializeRuntime() { Diagnostics.BootstrapHolder.sIf9Wh1zX3tIq(); }
    }
}
