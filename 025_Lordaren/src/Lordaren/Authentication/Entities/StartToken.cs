/*
 * Holds an optional application and an optional generic password, with the password marked
 * HideInLog.
 */
using Lordaren.Authentication.Entities;
using GallaTor.Logging;

namespace Lordaren.Authentication.Entities
{
    public class StartToken
    {
        public Application? Application { get; set; }
        
        [HideInLog]
        public string? AdGenericPassword { get; set; }
    }
}
