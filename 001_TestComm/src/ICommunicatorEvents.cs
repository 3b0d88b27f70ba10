namespace TestComm
{
    // Events interface for Communicator class
    public interface ICommunicatorEvents
    {

        // Event handlers...
        delegate void DataReceivedEventHandler( string DataString );
        delegate void CommandReceivedEventHandler( int CommandCode );
        event DataReceivedEventHandler DataReceived;
        event CommandReceivedEventHandler CommandReceived;

    } // Interface ICommunicatorEvents

} // Assembly
