using System;

namespace VelsaTo.Common.SDK.HEBEICA
{
    /// <summary>
    /// B8证件读取并对比
    /// </summary>
    public class IDCardAndCompareModel
    {
        /// <summary>
        /// 返回类型
        /// </summary>
        public int Type { get; set; }

        /// <summary>
        /// 返回消息码
        /// </summary>
        public int OpCode { get; set; }

        /// <summary>
        /// 抓拍图像的长度
        /// </summary>
        public int ScreenImgLength { get; set; }

        /// <summary>
        /// 读取到的长度（响应非99时无实际意义）
        /// </summary>
        public int Length { get; set; }

        /// <summary>
        /// 身份证芯片证件有效截止日期
        /// </summary>
        public string ValidityTime { get; set; }

        /// <summary>
        /// 响应描述
        /// </summary>
        public string Msg { get; set; }

        /// <summary>
        /// 证件签发机关。
        /// </summary>
        public string Depart { get; set; }

        /// <summary>
        /// 性别
        /// </summary>
        public string Sex { get; set; }

        /// <summary>
        /// 证件编号
        /// </summary>
        public string Number { get; set; }

        /// <summary>
        /// 民族
        /// </summary>
        public string Nation { get; set; }

        /// <summary>
        /// 比对过程中发现的问题
        /// </summary>
        public int ErrorCode { get; set; }

        /// <summary>
        /// 比对分数
        /// </summary>
        public int Score { get; set; }

        /// <summary>
        /// 住址
        /// </summary>
        public string Address { get; set; }

        /// <summary>
        /// 姓名
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// 出生
        /// </summary>
        public string Birth { get; set; }

        /// <summary>
        /// 头像图像
        /// </summary>
        public string ImgB64 { get; set; }

        /// <summary>
        /// 抓拍到的图像
        /// </summary>
        public string ImgComaprePath { get; set; }
    }
    /// <summary>
    /// 安全e铱权版对象
    /// </summary>
    public class IDCardModel
    {
        /// <summary>
        /// 返回类型
        /// </summary>
        public int Type { get; set; }

        /// <summary>
        /// 返回消息码
        /// </summary>
        public int OpCode { get; set; }

        /// <summary>
        /// 读取到的长度（响应非99时无实际意义）
        /// </summary>
        public int Length { get; set; }

        /// <summary>
        /// 证件有效截止日期
        /// </summary>
        public string ValidityTime { get; set; }

        /// <summary>
        /// 证件签发机关。
        /// </summary>
        public string Depart { get; set; }

        /// <summary>
        /// 证件编号
        /// </summary>
        public string Number { get; set; }

        /// <summary>
        /// 响应描述
        /// </summary>
        public string Msg { get; set; }

        /// <summary>
        /// 性别
        /// </summary>
        public string Sex { get; set; }

        /// <summary>
        /// 民族
        /// </summary>
        public string Nation { get; set; }

        /// <summary>
        /// 住址
        /// </summary>
        public string Address { get; set; }

        /// <summary>
        /// 姓名
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// 出生
        /// </summary>
        public string Birth { get; set; }

        /// <summary>
        /// 头像图像
        /// </summary>
        public string ImgB64 { get; set; }
    }
}
