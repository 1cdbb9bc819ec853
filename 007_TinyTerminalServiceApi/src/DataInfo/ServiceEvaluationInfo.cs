/*
 * Defines the JSON shapes for a service-rating form and its answer. Every field is renamed with
 * JsonProperty, so the JSON keys are the lowercase names, except "Suggest". ServiceEvaluationInfo
 * nests a star rating, a checkable label list and a free-text box, each with a default prompt.
 * ServiceEvaluationInfoResult carries the filled-in answer back.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace TinyTerminalServiceApi.DataInfo
{
    public class ServiceEvaluationInfo
    {
        [JsonProperty(PropertyName = "title")]
        public string Title = "请评价此次服务";

        [JsonProperty(PropertyName = "tips")]
        public List<ServiceEvaluationTips> Tips = new List<ServiceEvaluationTips>();

        [JsonProperty(PropertyName = "star")]
        public ServiceEvaluationStar Star = new ServiceEvaluationStar();

        [JsonProperty(PropertyName = "label")]
        public ServiceEvaluationLabel Label = new ServiceEvaluationLabel();

        /// <summary>
        /// The key is "Suggest" with a capital S, unlike the other keys, so JSON must use that
        /// exact spelling.
        /// </summary>
        [JsonProperty(PropertyName = "Suggest")]
        public ServiceEvaluationSuggestInfo Suggest = new ServiceEvaluationSuggestInfo();
    }

    /// <summary>
    /// Answer shape. The star count defaults to 0, labels reuse ServiceEvaluationLabelData with
    /// their Checked flags, and Suggest holds the typed text.
    /// </summary>
    public class ServiceEvaluationInfoResult
    {
        [JsonProperty(PropertyName = "star")]
        public int Star = 0;

        [JsonProperty(PropertyName = "label")]
        public List<ServiceEvaluationLabelData> Label = new List<ServiceEvaluationLabelData>();

        [JsonProperty(PropertyName = "Suggest")]
        public string Suggest = "";
    }

    public class ServiceEvaluationTips
    {
        [JsonProperty(PropertyName = "title")]
        public string Title;

        [JsonProperty(PropertyName = "value")]
        public string Value;
    }

    public class ServiceEvaluationStar
    {
        [JsonProperty(PropertyName = "offset")]
        public int Offset = 0;

        /// <summary>
        /// The title string contains inline HTML markup, a red asterisk span, not plain text.
        /// </summary>
        [JsonProperty(PropertyName = "title")]
        public string Title = "您对整体服务满意吗？<span style='color:red;'>*</span>";

        /// <summary>
        /// Number of stars. Messages has six entries, one more than this default of five.
        /// </summary>
        [JsonProperty(PropertyName = "length")]
        public int Length = 5;

        [JsonProperty(PropertyName = "messages")]
        public List<string> Messages = new List<string> { "请点击评价", "非常不满意", "不满意", "一般", "满意", "非常满意" };
    }

    public class ServiceEvaluationLabel
    {
        [JsonProperty(PropertyName = "title")]
        public string Title = "哪些服务值得表扬？";

        [JsonProperty(PropertyName = "data")]
        public List<ServiceEvaluationLabelData> Data = new List<ServiceEvaluationLabelData>();
    }

    public class ServiceEvaluationLabelData
    {
        [JsonProperty(PropertyName = "label")]
        public string Label;

        /// <summary>
        /// Defaults to unchecked, so labels sent without the key deserialize as unchecked.
        /// </summary>
        [JsonProperty(PropertyName = "checked")]
        public bool Checked = false;
    }

    public class ServiceEvaluationSuggestInfo
    {
        [JsonProperty(PropertyName = "title")]
        public string Title = "请输入您想说的其他评价";

        [JsonProperty(PropertyName = "enable")]
        public bool Enable = true;

        [JsonProperty(PropertyName = "data")]
        public string Data = "";

        /// <summary>
        /// Default cap of 200 applies to the suggestion text in Data.
        /// </summary>
        [JsonProperty(PropertyName = "maxlength")]
        public int Maxlength = 200;
    }
}
