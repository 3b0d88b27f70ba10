using TestComm;
using Xunit;

public class CommunicatorTests
{
    [Fact]
    public void SendingNeedsStartupAndTarget()
    {
        var a = new Communicator();
        Assert.False( a.SendData( "text" ) );
        Assert.False( a.SendCommand( 1 ) );
    }
}
