/*
 * Keeps data in a MemoryStream and exposes it as a COM IStream, so code that expects an IStream
 * can write image bytes into memory or read text from it. Text comes in through a UTF-8 writer and
 * raw bytes through IStream.Write, and ReadStream returns the whole buffer as one string. Read,
 * Write and ReadStream lock on the instance and share the buffer's single position.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.IO;
using System.Runtime.InteropServices.ComTypes;
namespace ZENMETEC.BarCodePrinter
{        
    [ComVisible(false)]
    public class NavStream : IStream
    {
        StreamWriter writer;
        MemoryStream stream = new MemoryStream();

        public NavStream()
        {
            // Text goes through this UTF-8 writer, with no byte order mark; bytes written via
            // IStream.Write go to the buffer as they are.
            writer = new StreamWriter(stream, new UTF8Encoding(false));
        }

        /// <summary>
        /// The position goes back to 0 so IStream.Read returns the written text from its start.
        /// </summary>
        public NavStream(string content) : this()
        {
            writer.Write(content);
            writer.Flush();
            stream.Position = 0;
        }

        /// <summary>
        /// Reads and writes the caller's buffer.
        /// </summary>
        public NavStream(MemoryStream _stream)
        {
            // The position stays where the caller left it, so reads and writes start there.
            stream = _stream;
            writer = new StreamWriter(stream, new UTF8Encoding(false));
        }

        public string ReadStream { 
            get
            {
                lock (this)
                {
                    string string_stream;

                    // Flushing first puts text still held in the writer into the result.
                    writer.Flush();

                    // The position is saved and restored so ReadStream does not move where
                    // IStream.Read or Write carry on.
                    long currPosition = stream.Position;
                    stream.Position = 0;
                    // The reader is not disposed, because disposing it would also close the shared
                    // buffer.
                    StreamReader streamReader = new StreamReader(stream, Encoding.UTF8);
                    string_stream = streamReader.ReadToEnd();

                    stream.Position = currPosition;

                    return string_stream;
                }
            }
        }

        void IStream.Read(byte[] pv, int cb, IntPtr pcbRead)
        {
            lock (this)
            {
                int bytesRead = 0;

                // At the end of the data pcbRead is set to 0; otherwise pv is filled from index 0
                // with up to cb bytes and the number actually read is reported.
                if (stream.Position < stream.Length)
                {
                    bytesRead = stream.Read(pv, 0, cb);
                    Marshal.WriteInt32(pcbRead, bytesRead);
                }
                else
                    Marshal.WriteInt32(pcbRead, 0);
            }
        }

        void IStream.Write(byte[] pv, int cb, IntPtr pcbWritten)
        {
            lock (this)
            {
                // A zero-length write, such as the last one from the chunked copy loop, only
                // reports 0 bytes written.
                if (cb == 0)
                {
                    Marshal.WriteInt32(pcbWritten, 0);
                    return;
                }

                // Binary data such as an image is stored byte for byte, after any text still
                // buffered in the writer.
                writer.Flush();
                stream.Write(pv, 0, cb);

                Marshal.WriteInt32(pcbWritten, cb);
            }
        }
        /// <summary>
        /// These remaining IStream members, Seek included, all throw, so a caller cannot reposition
        /// this stream through COM.
        /// </summary>
        void IStream.Clone(out IStream ppstm) { throw new Exception("The method or operation is not implemented."); }
        void IStream.Commit(int grfCommitFlags) { throw new Exception("The method or operation is not implemented."); }
        void IStream.CopyTo(IStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten) { throw new Exception("The method or operation is not implemented."); }
        void IStream.LockRegion(long libOffset, long cb, int dwLockType) { throw new Exception("The method or operation is not implemented."); }
        void IStream.Revert() { throw new Exception("The method or operation is not implemented."); }
        void IStream.Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition) { throw new Exception("The method or operation is not implemented."); }
        void IStream.SetSize(long libNewSize) { throw new Exception("The method or operation is not implemented."); }
        void IStream.Stat(out System.Runtime.InteropServices.ComTypes.STATSTG pstatstg, int grfStatFlag) { throw new Exception("The method or operation is not implemented."); }
        void IStream.UnlockRegion(long libOffset, long cb, int dwLockType) { throw new Exception("The method or operation is not implemented."); }
    }
}
