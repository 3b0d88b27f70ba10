namespace TestComm
{
    // Interface for Communicator class
    public interface ICommunicator
    {
        void Startup( string Name );
        bool SetTargetName( string Name );
        bool SendData( string DataString );
        bool SendCommand( int CommandCode );
        void Shutdown();
    } // Interface ICommunicator

} // Assembly
