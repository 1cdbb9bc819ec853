/*
 * An inquiry question with its options and answer fields; Options stays null unless assigned,
 * unlike the lists in other classes.
 */
using System;
using System.Collections.Generic;

namespace MQDomain
{
    public class MQQuestion
    {
        public String Id { get; set; }
        public String Content { get; set; }
        public List<String> Options { get; set; }
        public String Answer { get; set; }
        public String AbortAnswer { get; set; }
        public String JumpAnswer { get; set; }
        public String JumpIndex { get; set; }
    }
}
