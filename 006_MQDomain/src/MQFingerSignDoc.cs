/*
 * A document to be signed, with its signers and keywords; the constructor creates empty lists so
 * both start non-null.
 */
using System.Collections.Generic;

namespace MQDomain
{
    public class MQFingerSignDoc
    {
        public MQFingerSignDoc()
        {
            Persons = new List<MQPerson>();
            Keywords = new List<MQKeyword>();
        }

        public MQDocument Document { get; set; }
        public List<MQPerson> Persons { get; set; }
        public List<MQKeyword> Keywords { get; set; }
    }
}
