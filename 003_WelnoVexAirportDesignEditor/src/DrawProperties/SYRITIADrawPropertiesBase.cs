/*
 * Base for draw-property classes, whose constructors set the settings section; Save and Load are
 * empty virtual hooks.
 */
using AMS.Profile;
using System;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.DrawProperties
{
    [Serializable()]
    public class SYRITIADrawPropertiesBase
    {

        protected string SectionName;

        public virtual void Save(Ini settings)
        {

        }

        public virtual void Load(Ini settings)
        {


        }
    }
}
