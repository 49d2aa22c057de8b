using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using EvvoDor;
using EvvoDorStubs;
using Xunit;

public class EventProviderTests
{
	/// <summary>
	/// Cookies on this component tell each test which sinks are advised at that moment.
	/// </summary>
	private readonly ZipComponentConnectionPoint component = new ZipComponentConnectionPoint();
	private readonly _IEvvotraZIPCtrlEvents_Event events;

	public EventProviderTests()
	{
		// The runtime finds the provider through the event interface's ComEventInterface attribute.
		ComEventInterfaceAttribute attribute = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(_IEvvotraZIPCtrlEvents_Event), typeof(ComEventInterfaceAttribute));
		Assert.Equal(typeof(_IEvvotraZIPCtrlEvents), attribute.SourceInterface);
		// The provider takes the component as its only constructor argument;
		// SubscribeThroughAnotherProvider builds a second one the same way.
		events = (_IEvvotraZIPCtrlEvents_Event)Activator.CreateInstance(attribute.EventProvider, component);
	}

	private int FireStatus(string filename, int progress)
	{
		// Starts at 0, so a fire that reaches no sink returns 0.
		int cancel = 0;
		// The lambda captures cancel, so a handler's write through the ref parameter is visible
		// after Fire returns.
		component.Fire(sink => sink.Status(filename, progress, ref cancel));
		return cancel;
	}

	[Fact]
	public void SubscribingAdvisesASinkThatDeliversTheEvent()
	{
		string seen = null;
		events.Status += delegate (string Filename, int Progress, ref int Cancel) { seen = Filename + " " + Progress; };

		// One added handler gives exactly one advised sink.
		Assert.Single(component.Cookies);
		FireStatus("a.zip", 30);
		Assert.Equal("a.zip 30", seen);
	}

	[Fact]
	public void ValuesTheHandlersWriteReachTheComponent()
	{
		events.Status += delegate (string Filename, int Progress, ref int Cancel) { Cancel = 1; };
		events.ZipPreprocessFile += delegate (ref string Filename, ref DateTime FileDate, ref int FileAttrib, ref string FileComment, ref int Cancel)
		{
			Filename = "renamed.txt";
			FileDate = new DateTime(2001, 2, 3);
			FileAttrib = 32;
			FileComment = "note";
		};
		events.UnzipPreprocessFile += delegate (ref string Filename, ref DateTime FileDate, ref int FileAttrib, ref int Cancel) { Cancel = 2; };
		events.GetData += delegate (string Filename, ref object DataToCompress, ref int EndOfData)
		{
			DataToCompress = new byte[] { 1, 2 };
			EndOfData = 1;
		};
		events.ChangeDisk += delegate (string Drive, int DiskNo, int Reason, ref int Cancel) { Cancel = DiskNo; };
		// These locals, like those below, are captured by the Fire lambdas so each ref write lands
		// in them.
		int overallCancel = 0, dataInCancel = 0;
		events.OverallStatus += delegate (string Filename, int Progress, ref int Cancel) { Cancel = Progress; };
		events.DataIn += delegate (string Filename, int Position, object UncompressedData, ref int Cancel, int EndOfData) { Cancel = ((byte[])UncompressedData).Length; };

		Assert.Equal(1, FireStatus("a", 1));
		string name = "x.txt", comment = "";
		DateTime date = DateTime.MinValue;
		int attrib = 0, cancel = 0, unzipCancel = 0, endOfData = 0, diskCancel = 0;
		object data = null;
		component.Fire(sink => sink.ZipPreprocessFile(ref name, ref date, ref attrib, ref comment, ref cancel));
		component.Fire(sink => sink.UnzipPreprocessFile(ref name, ref date, ref attrib, ref unzipCancel));
		component.Fire(sink => sink.GetData("x.txt", ref data, ref endOfData));
		component.Fire(sink => sink.ChangeDisk("A:", 3, 0, ref diskCancel));
		component.Fire(sink => sink.OverallStatus("x.txt", 70, ref overallCancel));
		component.Fire(sink => sink.DataIn("x.txt", 0, new byte[5], ref dataInCancel, 1));

		// cancel stays 0 because the ZipPreprocessFile handler never writes Cancel.
		Assert.Equal(new object[] { "renamed.txt", new DateTime(2001, 2, 3), 32, "note", 0 }, new object[] { name, date, attrib, comment, cancel });
		Assert.Equal(2, unzipCancel);
		Assert.Equal(new byte[] { 1, 2 }, data);
		Assert.Equal(1, endOfData);
		Assert.Equal(3, diskCancel);
		Assert.Equal(70, overallCancel);
		// The DataIn handler wrote the length of the 5-byte array the component passed, so the
		// object argument reached it.
		Assert.Equal(5, dataInCancel);
	}

	[Fact]
	public void RemovingAHandlerUnadvisesOnlyItsSink()
	{
		int first = 0, second = 0;
		_IEvvotraZIPCtrlEvents_StatusEventHandler one = delegate (string Filename, int Progress, ref int Cancel) { first++; };
		_IEvvotraZIPCtrlEvents_StatusEventHandler two = delegate (string Filename, int Progress, ref int Cancel) { second++; };
		events.Status += one;
		events.Status += two;
		// The keys come out sorted, so cookies[0] belongs to one and cookies[1] to two, which was
		// added second.
		int[] cookies = new int[2];
		component.Cookies.CopyTo(cookies, 0);

		events.Status -= one;
		// Only the sink of the removed handler was unadvised.
		Assert.Equal(new[] { cookies[1] }, component.Cookies);

		// A handler never added leaves the advised one alone.
		events.Status -= one;
		// A removal on another event, with nothing added, must not touch the Status sink.
		events.OverallStatus -= delegate (string Filename, int Progress, ref int Cancel) { };
		Assert.Single(component.Cookies);

		FireStatus("a", 1);
		// first stays 0 because its sink is gone; second ran once.
		Assert.Equal(new[] { 0, 1 }, new[] { first, second });
	}

	[Fact]
	public void AnAddAfterTheLastRemovalConnectsAgain()
	{
		int calls = 0;
		_IEvvotraZIPCtrlEvents_StatusEventHandler handler = delegate (string Filename, int Progress, ref int Cancel) { calls++; };
		// Removing before any add, or after the last removal, does nothing.
		events.Status -= handler;
		events.Status += handler;
		events.Status -= handler;
		events.Status -= handler;
		Assert.Empty(component.Cookies);
		// With no sink advised, this fire reaches no handler, so calls stays 0.
		FireStatus("a", 1);

		events.Status += handler;
		FireStatus("a", 1);
		// Only the fire after the re-add counted, showing the last removal really disconnected.
		Assert.Equal(1, calls);
		Assert.Single(component.Cookies);
	}

	[Fact]
	public void DisposeUnadvisesEverySink()
	{
		int calls = 0;
		events.Status += delegate (string Filename, int Progress, ref int Cancel) { calls++; };
		events.GetData += delegate (string Filename, ref object DataToCompress, ref int EndOfData) { calls++; };

		((IDisposable)events).Dispose();

		// Dispose dropped the sinks of both events, not just one.
		Assert.Empty(component.Cookies);
		FireStatus("a", 1);
		Assert.Equal(0, calls);
	}

	[Fact]
	public void AProviderThatIsCollectedUnadvisesItsSinks()
	{
		// NoInlining keeps the second provider out of this frame, so nothing here holds it and the
		// collector can finalize it, which runs UnadviseAll.
		SubscribeThroughAnotherProvider();
		GC.Collect();
		// Waits for that finalizer before checking the cookies.
		GC.WaitForPendingFinalizers();

		Assert.Empty(component.Cookies);
	}

	[MethodImpl(MethodImplOptions.NoInlining)]
	private void SubscribeThroughAnotherProvider()
	{
		// The shared provider has no handlers in this test, so Cookies reflects only this
		// provider's sink.
		_IEvvotraZIPCtrlEvents_Event provider = (_IEvvotraZIPCtrlEvents_Event)Activator.CreateInstance(events.GetType(), component);
		provider.Status += delegate (string Filename, int Progress, ref int Cancel) { };
		Assert.Single(component.Cookies);
	}
}
