using System;
using System.Runtime.InteropServices;
using EvvoDor;
using EvvoDorStubs;

// Subscribes to the component's Status event the way the runtime does (through the event
// interface's provider), lets the stand-in component fire it, and prints what came back.
internal static class Program
{
	private static void Main()
	{
		ZipComponentConnectionPoint component = new ZipComponentConnectionPoint();
		ComEventInterfaceAttribute events = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(_IEvvotraZIPCtrlEvents_Event), typeof(ComEventInterfaceAttribute));
		_IEvvotraZIPCtrlEvents_Event provider = (_IEvvotraZIPCtrlEvents_Event)Activator.CreateInstance(events.EventProvider, component);

		provider.Status += delegate (string Filename, int Progress, ref int Cancel)
		{
			Console.WriteLine("handler: Status(" + Filename + ", " + Progress + "%), asking to cancel");
			Cancel = 1;
		};
		Console.WriteLine("sinks advised: " + component.Cookies.Count);

		int cancel = 0;
		component.Fire(sink => sink.Status("maps.zip", 40, ref cancel));
		Console.WriteLine("component got back: Cancel = " + cancel);

		((IDisposable)provider).Dispose();
		Console.WriteLine("after Dispose, sinks advised: " + component.Cookies.Count);
	}
}
