/*
 * Wraps a Guid in a BaseModel-derived object, converting implicitly from Guid or Guid? and back to
 * Guid.
 */
using System;

namespace Core.DataModel
{
    public class GuidModel : BaseModel
    {
        public Guid Result { get; set; }

        public static implicit operator GuidModel(Guid value)
        {
            GuidModel returnValue = new GuidModel();
            returnValue.Result = value;
            return returnValue;
        }

        /// <summary>
        /// A null Guid? becomes a model holding Guid.Empty.
        /// </summary>
        public static implicit operator GuidModel(Guid? value)
        {
            GuidModel returnValue = new GuidModel();
            returnValue.Result = value.GetValueOrDefault();
            return returnValue;
        }

        public static implicit operator Guid(GuidModel value)
        {
            // A null model converts to Guid.Empty instead of throwing.
            return (value == null) ? default(Guid) : value.Result;
        }
    }
}
