/*
 * Holds Content, Format and HashType strings, set either by the constructor or by the setters.
 */
namespace BelreMex.anysign
{
	public class Image
	{
		private string Content;

		private string Format;

		private string HashType;

		public Image()
		{
		}

		/// <summary>
		/// Parameters run format, content, hashType; swapping the first two arguments still
		/// compiles, since both are strings.
		/// </summary>
		public Image(string format, string content, string hashType)
		{
			this.Format = format;
			this.Content = content;
			this.HashType = hashType;
		}

		public string getContent()
		{
			return this.Content;
		}

		public string getFormat()
		{
			return this.Format;
		}

		public string getHashType()
		{
			return this.HashType;
		}

		public void setContent(string content)
		{
			this.Content = content;
		}

		public void setFormat(string format)
		{
			this.Format = format;
		}

		public void setHashType(string hashType)
		{
			this.HashType = hashType;
		}
	}
}
