/*
 * Checks that MySource delivers synchronous firings in order and that an asynchronous firing
 * reaches every entry of the invocation list.
 */
using System.Collections.Generic;
using System.Threading;
using Xunit;

namespace EventsDemo.Tests
{
	public class MySourceTests
	{
		[Fact]
		public void FireEventDeliversEachCallInTurn()
		{
			var received = new List<string>();
			var src = new MySource();
			src.SomeEvent += (number, str) => received.Add(number + str);
			src.FireEvent(1, "AAA");
			src.FireEvent(2, "BBB");
			Assert.Equal(new[] { "1AAA", "2BBB" }, received);
		}

		[Fact]
		public void FireEventAsyncCallsEveryEntryOfTheInvocationList()
		{
			// The same handler added twice makes two list entries, and each signals once to bring
			// the count to zero.
			var calls = new CountdownEvent(2);
			var src = new MySource();
			SomeDelegate handler = (number, str) =>
			{
				if(number == 1 && str == "AAA")
				{
					calls.Signal();
				}
			};
			src.SomeEvent += handler;
			src.SomeEvent += handler;
			src.FireEventAsync(1, "AAA");
			Assert.True(calls.Wait(5000));
		}
	}
}
