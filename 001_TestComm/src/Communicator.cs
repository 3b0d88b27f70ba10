/*
 * Lets separate windowed processes exchange strings and integer commands through Windows messages.
 * Startup creates a hidden popup window whose caption is the name other processes search for.
 * SetTargetName finds a peer window by its caption, and both Startup and a successful lookup are
 * needed before SendData or SendCommand will send anything. Strings are serialized and sent with
 * WM_COPYDATA, and command codes are posted as WM_USER messages. WndProc turns the same two
 * messages arriving at this window into the DataReceived and CommandReceived events.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace TestComm
{

    // Communicator class...
    public partial class Communicator : NativeWindow, ICommunicator, ICommunicatorEvents
    {

        // Event handlers...
        private ICommunicatorEvents.DataReceivedEventHandler DataReceivedEvent;
        private ICommunicatorEvents.CommandReceivedEventHandler CommandReceivedEvent;
        private const int WM_COPYDATA = 0x4A;
        private const int WM_USER = 0x0400;

        // WinAPI functions...
        [ DllImport( "user32.dll", EntryPoint = "FindWindow", CharSet = CharSet.Auto, SetLastError = true ) ]
        private static extern System.IntPtr FindWindow (
            [ MarshalAs( UnmanagedType.LPTStr ) ] string lpClassName,
            [ MarshalAs( UnmanagedType.LPTStr ) ] string lpWindowName
        );
        [ DllImport( "user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto, SetLastError = true ) ]
        private static extern int SendMessage (
            System.IntPtr hWnd,
            int Msg,
            int wParam,
            ref COPYDATASTRUCT lParam
        );
        [ DllImport( "user32.dll", EntryPoint = "PostMessage", CharSet = CharSet.Auto, SetLastError = true ) ]
        private static extern bool PostMessage (
            System.IntPtr hWnd,
            uint Msg,
            System.IntPtr wParam,
            System.IntPtr lParam
        );
        [ DllImport( "user32.dll", EntryPoint = "DestroyWindow", CharSet = CharSet.Auto, SetLastError = true ) ]
        private static extern bool DestroyWindow (
            System.IntPtr hWnd
        );
        /// <summary>
        /// Managed copy of the Win32 COPYDATASTRUCT layout; dwData is left at zero by SendData and
        /// never read by WndProc.
        /// </summary>
        private struct COPYDATASTRUCT
        {
            public System.IntPtr dwData;
            [ MarshalAs( UnmanagedType.I4 ) ]
            public int cbData;
            public System.IntPtr lpData;
        }

        // Only lets a plain string through when reading received data...
        private sealed class StringOnlyBinder : SerializationBinder
        {
            /// <summary>
            /// Called by the formatter for each type in the stream, so any payload naming a type
            /// other than string throws here and stops the deserialize in WndProc.
            /// </summary>
            public override Type BindToType ( string assemblyName, string typeName )
            {
                if ( typeName == typeof( string ).FullName ) return typeof( string );
                throw new SerializationException( "Unexpected type in received data." );
            }
        }

        // Other constants...
        private const int WS_POPUP = unchecked( (int)0x80000000 );

        // Local data...
        private bool bActive, bTarget;
        /// <summary>
        /// Handle of the peer window, used only while bTarget is true.
        /// </summary>
        private System.IntPtr m_hTargetWnd;

        // Constructor method...
        public Communicator ()
        {
            this.bActive = false;
            this.bTarget = false;
        }

        // Startup procedure...
        public void Startup ( string Name )
        {

            // The window is zero-sized and never shown; it exists to own a message queue and carry
            // a findable caption.
            CreateParams p = new CreateParams();
            p.X = 0;
            p.Y = 0;
            p.Width = 0;
            p.Height = 0;
            p.Caption = Name;
            p.Style = WS_POPUP;
            // Attaching the new handle to this NativeWindow routes its messages to the WndProc
            // override below.
            this.CreateHandle( p );

            this.bActive = true;

        } // Startup

        // SetTargetName function...
        public bool SetTargetName ( string Name )
        {
            System.IntPtr nWnd;

            // Find the target window...
            try
            {
                // A null class name makes FindWindow match on the window title alone.
                nWnd = FindWindow( null, Name );
            }
            catch ( Exception )
            {
                nWnd = System.IntPtr.Zero;
            }

            // If it wasn't found then return false with no change to the communicator...
            if ( nWnd.Equals( System.IntPtr.Zero ) ) {
                // A failed lookup disables sending but leaves the previous handle in m_hTargetWnd.
                this.bTarget = false;
                return false;
            }

            // We have found it so store handle and set flags...
            m_hTargetWnd = nWnd;
            this.bTarget = true;

            // Return with success...
            return true;
        } // SetTargetName

        // Send data procedure...
        public bool SendData ( string DataString )
        {
            // Returns false without sending unless Startup has run and the last SetTargetName call
            // succeeded.
            if ( !( this.bActive && this.bTarget ) ) return false;

            // Serialize the string...
            BinaryFormatter formatter = new BinaryFormatter();
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            // The stream holds the formatter's header as well as the text, so cbData is larger
            // than the string's length.
            formatter.Serialize( stream, DataString );
            byte[] data_bytes = stream.ToArray();

            // Copy it to unmanaged memory and point a COPYDATASTRUCT at it...
            COPYDATASTRUCT cds = default( COPYDATASTRUCT );
            cds.cbData = data_bytes.Length;
            // The receiver cannot read this process's managed memory, so the bytes go into a
            // global block that WM_COPYDATA hands to the system to copy across.
            cds.lpData = Marshal.AllocHGlobal( data_bytes.Length );
            Marshal.Copy( data_bytes, 0, cds.lpData, data_bytes.Length );

            // Send it, then free the memory...
            SendMessage( m_hTargetWnd, WM_COPYDATA, 0, ref cds );
            Marshal.FreeHGlobal( cds.lpData );
            return true;
        } // SendData

        // Send command procedure...
        public bool SendCommand ( int CommandCode )
        {
            if ( !( this.bActive && this.bTarget ) ) return false;
            // The code travels in lParam with wParam zero; PostMessage returns without waiting and
            // its result only reports whether the message was queued.
            return PostMessage( m_hTargetWnd, (uint)WM_USER, System.IntPtr.Zero, new System.IntPtr( CommandCode ) );
        }

        // Shutdown Procedure...
        public void Shutdown ()
        {
            if ( ! this.bActive ) return;
            // The handle is read first because ReleaseHandle detaches it from this object, after
            // which the window is destroyed through the saved value.
            System.IntPtr hWnd = this.Handle;
            this.ReleaseHandle();
            DestroyWindow( hWnd );
            this.bActive = false;
        }

        // Events...
        public event ICommunicatorEvents.DataReceivedEventHandler DataReceived
        {
            // Synchronized accessors lock on the instance so that concurrent subscribe and
            // unsubscribe calls don't lose a handler.
            [ MethodImpl( MethodImplOptions.Synchronized ) ]
            add
            {
                DataReceivedEvent = ( ICommunicatorEvents.DataReceivedEventHandler ) System.Delegate.Combine( DataReceivedEvent, value );
            }

            [ MethodImpl( MethodImplOptions.Synchronized ) ]
            remove
            {
                DataReceivedEvent = ( ICommunicatorEvents.DataReceivedEventHandler ) System.Delegate.Remove( DataReceivedEvent, value );
            }
        }
        public event ICommunicatorEvents.CommandReceivedEventHandler CommandReceived
        {
            [ MethodImpl( MethodImplOptions.Synchronized ) ]
            add
            {
                CommandReceivedEvent = ( ICommunicatorEvents.CommandReceivedEventHandler ) System.Delegate.Combine( CommandReceivedEvent, value );
            }

            [ MethodImpl( MethodImplOptions.Synchronized ) ]
            remove
            {
                CommandReceivedEvent = ( ICommunicatorEvents.CommandReceivedEventHandler ) System.Delegate.Remove( CommandReceivedEvent, value );
            }
        }

        // WndProc - Hooks into the message loop...
        protected override void WndProc ( ref Message m )
        {
            // Matches the messages SendCommand posts, with the command code read back from lParam.
            if ( m.Msg == WM_USER ) {
                // Raise the event...
                if ( CommandReceivedEvent != null ) {
                    CommandReceivedEvent( m.LParam.ToInt32() );
                }
            }
            else if ( m.Msg == WM_COPYDATA ) {

                // Uses the COPYDATASTRUCT struct to retrieve string...
                BinaryFormatter formatter = new BinaryFormatter();
                formatter.Binder = new StringOnlyBinder();
                // GetLParam marshals the struct that lParam points to; a null result falls back to
                // a default struct with cbData zero.
                COPYDATASTRUCT cds = ( COPYDATASTRUCT ) ( m.GetLParam( typeof( COPYDATASTRUCT ) ) ?? default( COPYDATASTRUCT ) );
                checked {
                    int DataSize = cds.cbData;
                    // Inside checked, DataSize + 1 throws on overflow instead of wrapping; the
                    // array is one byte longer than the copied data.
                    byte[] data_bytes = new byte[ DataSize + 1 ];
                    Marshal.Copy( cds.lpData, data_bytes, 0, DataSize );

                    // Get string...
                    System.IO.MemoryStream stream = new System.IO.MemoryStream( data_bytes );
                    // The binder only admits string, so the conversion here receives a string.
                    string DataString = Conversions.ToString( formatter.Deserialize( stream ) );

                    // Raise the event...
                    if ( DataReceivedEvent != null ) DataReceivedEvent( DataString );
                }

            }

            // Always pass the base class...
            base.WndProc( ref m );
        } // WndProc

    } // Communicator class

} // Assembly
