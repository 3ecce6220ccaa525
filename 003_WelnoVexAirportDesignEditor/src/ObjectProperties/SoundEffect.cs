/*
 * Holds one sound emitter's name, radius, minimum attenuation distance and sound source path.
 * These are filled either by the full constructor or through the properties after the
 * parameterless one, and GenerateSoundEffect drives two private text builders.
 */
using System.Text;

namespace WelnoVex.AirportDesignEditor.ObjectProperties
{
    public class SoundEffect
    {
        public double Radius { get; set; }
        public double MinAttenDistance { get; set; }
        public string Name { get; set; }
        public string SoundSourcePath { get; set; }

        public SoundEffect() { }

        public SoundEffect(string name, double radius, double minAttenDistance, string soundSourcePath)
        {
            Name = name;
            Radius = radius;
            MinAttenDistance = minAttenDistance;
            SoundSourcePath = soundSourcePath;
        }

        /// <summary>
        /// Builds the control effect before the effect, and each builder produces its text from its
        /// own StringBuilder.
        /// </summary>
        public void GenerateSoundEffect()
        {
            generateControlEffect();
            generateEffect();
        }

        private string generateControlEffect()
        {
            StringBuilder builder = new StringBuilder();

            return builder.ToString();
        }

        private string generateEffect()
        {
            StringBuilder builder = new StringBuilder();
            
            return builder.ToString();
        }
    }
}
