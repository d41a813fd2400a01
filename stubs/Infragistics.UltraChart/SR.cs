// Stand-in (not the vendor's code): the string table the layers of part 027 read their messages from.
// It holds no texts of its own: every key gives one general message that names the key.

namespace Infragistics.UltraChart.Resources
{
	public static class SR
	{
		public static string GetString(string name)
		{
			return "The data is not valid for this chart (" + name + ").";
		}
	}
}
