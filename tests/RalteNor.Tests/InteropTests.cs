/*
 * Tests the event plumbing without a real control. Connections plays the control's connection
 * point container and point, recording each advised sink under its cookie. Provider builds the
 * event provider that _DSKTftpEvents_Event names, handing it Connections as the COM object. The
 * facts check four things: each handler gets its own sink, Dispose unadvises every sink, the
 * multicaster raises AxPridaDex's events with the host as sender, and an AxPridaDex with no
 * created control throws.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using AxRalteNor;
using RalteNor;
using Xunit;

public class InteropTests
{
    /// <summary>The control's side of the connection: one connection point that lists each advised sink by its cookie.</summary>
    private class Connections : IConnectionPointContainer, IConnectionPoint
    {
        /// <summary>
        /// Sorted, so Keys comes in cookie order, matching the arrays the tests assert.
        /// </summary>
        public readonly SortedDictionary<int, _DSKTftpEvents> Sinks = new SortedDictionary<int, _DSKTftpEvents>();
        /// <summary>
        /// Records the interface id asked of FindConnectionPoint. The first test checks that it is
        /// the event interface's GUID.
        /// </summary>
        public Guid Asked;
        private int cookies;

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) { Asked = riid; ppCP = this; }
        /// <summary>
        /// Cookies start at 1 and rise, so the first handler added gets 1 and the second gets 2.
        /// The cast lets tests call a sink directly, as the control would.
        /// </summary>
        public void Advise(object pUnkSink, out int pdwCookie) { pdwCookie = ++cookies; Sinks.Add(pdwCookie, (_DSKTftpEvents)pUnkSink); }
        /// <summary>
        /// Asserting the removal makes an unknown or repeated cookie fail the test.
        /// </summary>
        public void Unadvise(int dwCookie) { Assert.True(Sinks.Remove(dwCookie)); }
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotSupportedException(); }
        public void GetConnectionInterface(out Guid pIID) { throw new NotSupportedException(); }
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotSupportedException(); }
        public void EnumConnections(out IEnumConnections ppEnum) { throw new NotSupportedException(); }
    }

    private static _DSKTftpEvents_Event Provider(Connections control)
    {
        // The provider that the runtime makes for a COM object, found as the runtime finds it.
        Type provider = typeof(_DSKTftpEvents_Event).GetCustomAttribute<ComEventInterfaceAttribute>().EventProvider;
        // Passes Connections to the provider's constructor, as the object whose connection point
        // it uses.
        return (_DSKTftpEvents_Event)Activator.CreateInstance(provider, control);
    }

    [Fact]
    public void EachHandlerHasItsOwnSinkAndIsRemovedAlone()
    {
        var control = new Connections();
        _DSKTftpEvents_Event events = Provider(control);
        var got = new List<string>();
        RalteNor._DSKTftpEvents_TftpProgressEventHandler first = (percent, bytes) => got.Add("first " + percent + " " + bytes);
        events.TftpProgress += first;
        events.TftpQueryCompleted += (action, host, remote, local, status, mode, size, time) => got.Add(string.Join(" ", action, host, remote, local, status, mode, size, time));
        Assert.Equal(typeof(_DSKTftpEvents).GUID, control.Asked);
        Assert.Equal(new[] { 1, 2 }, control.Sinks.Keys);
        // Both sinks receive both calls, which makes four calls in all. The final assertion
        // expects only two entries, proving that each sink forwards only its own handler's event.
        foreach (_DSKTftpEvents sink in control.Sinks.Values)
        {
            sink.TftpProgress(50, 512);
            sink.TftpQueryCompleted(2, "host", "remote", "local", 5, 1, 1300, 42);
        }
        // Removing the first handler must unadvise cookie 1 alone, leaving sink 2.
        events.TftpProgress -= first;
        Assert.Equal(new[] { 2 }, control.Sinks.Keys);
        control.Sinks[2].TftpQueryCompleted(1, "h", "r", "l", 0, 1, 7, 3);
        Assert.Equal(new[] { "first 50 512", "2 host remote local 5 1 1300 42", "1 h r l 0 1 7 3" }, got);
    }

    [Fact]
    public void DisposeUnadvisesEverySinkAndThrowsNothing()
    {
        var control = new Connections();
        _DSKTftpEvents_Event events = Provider(control);
        // Two handlers make two sinks. Dispose must unadvise both, and Unadvise's assertion fails
        // on any wrong cookie.
        events.TftpCompleted += () => { };
        events.TftpRetransmit += (opcode, block, size) => { };
        ((IDisposable)events).Dispose();
        Assert.Empty(control.Sinks);
    }

    [Fact]
    public void MulticasterRaisesEachEventOfAxPridaDexWithItsArguments()
    {
        // Never created as a control, so ocx is null, but the events work without it.
        var control = new AxPridaDex();
        var got = new List<object>();
        control.TftpQueryCompleted += (s, e) => got.AddRange(new object[] { s, e.nAction, e.strHost, e.strRemoteFile, e.strLocalFile, e.lStatus, e.nMode, e.lSize, e.lTime });
        control.TftpProgress += (s, e) => got.AddRange(new object[] { s, e.nPercentComplete, e.nBytesTransferred });
        control.TftpRetransmit += (s, e) => got.AddRange(new object[] { s, e.nOpCode, e.lBlockIndex, e.lBlockSize });
        control.TftpCompleted += (s, e) => got.Add(s);
        var multicaster = new AxPridaDexEventMulticaster(control);
        multicaster.TftpQueryCompleted(2, "host", "remote", "local", 5, 1, 1300, 42);
        multicaster.TftpProgress(50, 512);
        multicaster.TftpRetransmit(3, 7, 511);
        multicaster.TftpCompleted();
        // The host is the sender of every event. The short values need casts, because a boxed
        // short never equals a boxed int of the same value.
        Assert.Equal(new object[] { control, (short)2, "host", "remote", "local", 5, (short)1, 1300, 42, control, (short)50, 512, control, (short)3, 7, 511, control }, got);
    }

    [Fact]
    public void AxPridaDexWithoutItsControlThrows()
    {
        // The control was never created, so ocx is null and Control throws before any call.
        Assert.Throws<AxHost.InvalidActiveXStateException>(() => new AxPridaDex().Get("host", "remote", "local"));
    }
}
