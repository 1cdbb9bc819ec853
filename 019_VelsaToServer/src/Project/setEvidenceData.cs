/*
 * Plain data holder for one evidence item: an integer type plus format and content strings.
 */
namespace VelsaTo.Server.Project
{
		public class setEvidenceData
		{
			public int evidenceType { get; set; }
			public string Format { get; set; }
			public string Content { get; set; }
		}
}
