using System;

namespace EventsDemo
{
	/// <summary>
	/// Fires an event to every delegate of its invocation list, one after another or each on its
	/// own thread pool call.
	/// </summary>
	public class EventsHelper
	{
		delegate void InvokeTarget(Delegate target, object[] args);

		public static void Fire(Delegate del, params object[] args)
		{
			if(del == null)
			{
				return;
			}
			foreach(Delegate target in del.GetInvocationList())
			{
				Invoke(target, args);
			}
		}

		// A delegate's own BeginInvoke takes only one target, so each entry gets its own call.
		public static void FireAsync(Delegate del, params object[] args)
		{
			if(del == null)
			{
				return;
			}
			foreach(Delegate target in del.GetInvocationList())
			{
				new InvokeTarget(Invoke).BeginInvoke(target, args, null, null);
			}
		}

		static void Invoke(Delegate target, object[] args)
		{
			target.DynamicInvoke(args);
		}
	}
}
