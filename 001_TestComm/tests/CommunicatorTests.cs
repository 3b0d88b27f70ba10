using System;
using System.Diagnostics;
using System.Windows.Forms;
using TestComm;
using Xunit;

public class CommunicatorTests
{
    // Runs the message loop until the condition holds, for a few seconds at most...
    private static bool PumpUntil ( Func<bool> condition )
    {
        Stopwatch clock = Stopwatch.StartNew();
        while ( !condition() && clock.Elapsed.TotalSeconds < 5 ) Application.DoEvents();
        return condition();
    }

    [ Fact ]
    public void SendsDataAndCommandsToTarget ()
    {
        Communicator a = new Communicator(), b = new Communicator();
        string data = null;
        int command = 0;
        b.DataReceived += s => data = s;
        b.CommandReceived += c => command = c;
        a.Startup( "A" );
        b.Startup( "B" );

        Assert.True( PumpUntil( () => a.SetTargetName( "B" ) ) );
        Assert.True( a.SendCommand( 42 ) );
        Assert.True( PumpUntil( () => command == 42 ) );
        Assert.True( a.SendData( "Grüße, B" ) );
        Assert.True( PumpUntil( () => data == "Grüße, B" ) );

        // Once shut down, B can no longer be targeted; shutting down again does no harm...
        b.Shutdown();
        Assert.False( a.SetTargetName( "B" ) );
        b.Shutdown();
    }

    [ Fact ]
    public void SendingNeedsStartupAndTarget ()
    {
        Communicator a = new Communicator();
        Assert.False( a.SendData( "text" ) );
        Assert.False( a.SendCommand( 1 ) );
        a.Startup( "C" );
        Assert.False( a.SetTargetName( "no window has this name" ) );
        Assert.False( a.SendData( "text" ) );
    }
}
