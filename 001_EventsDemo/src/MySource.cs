/*
 * Raises SomeEvent through EventsHelper, running the subscribers in turn or each on its own thread
 * pool call; MySink shows both values in a message box.
 */
using System.Windows.Forms;

namespace EventsDemo
{
	public delegate void SomeDelegate(int number, string str);

	public class MySource
	{
		public event SomeDelegate SomeEvent;

		public void FireEvent(int number, string str)
		{
			EventsHelper.Fire(SomeEvent, number, str);
		}

		public void FireEventAsync(int number, string str)
		{
			EventsHelper.FireAsync(SomeEvent, number, str);
		}
	}

	public class MySink
	{
		public void OnSomeEvent(int number, string str)
		{
			MessageBox.Show("Number: " + number + ", string: " + str, "MySink");
		}
	}
}
