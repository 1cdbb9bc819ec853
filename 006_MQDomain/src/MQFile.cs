/*
 * Describes one transferred file by its name, extension and base64 content. Category tells which
 * kind of photo, video or PDF the file holds.
 */
using System;

namespace MQDomain
{
    public class MQFile
    {
        /// <summary>
        /// 文件名称
        /// </summary>
        public String FileName { get; set; }
        /// <summary>
        /// 文件扩展名
        /// </summary>
        public String Extension { get; set; }

        public MQFileEnum Category { get; set; }

        /// <summary>
        /// base64编码的内容
        /// </summary>
        public String Content { get; set; }
    }

    public enum MQFileEnum
    {
        /// <summary>
        /// Numbering starts at 1, so the other members run from 2 to 16 and an unset Category,
        /// whose default is 0, matches no member.
        /// </summary>
        PHOTO_ID_HEAD = 1,
        PHOTO_ID_MERGE,
        PHOTO_VER_FACE,
        PHOTO_VER_ENV,
        PHOTO_FINGER_ORIGINAL,
        PHOTO_FINGER_COLORED,
        PHOTO_PENSIGN,
        PHOTO_FP_MERGE,
        PHOTO_FP_ENV,
        VIDEO_VER,
        VIDEO_FP,
        VIDEO_INQUIRY,
        VIDEO_FULL,
        PDF_DOC,
        PDF_INQUIRY,
        PDF_RECORD
    }
}
