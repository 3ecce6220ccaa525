/*
 * Builds the approach-light layout for one runway end as a PPath made of child nodes. The
 * constructor stores the geometry and calls Draw, which picks a builder from lightType. Each
 * builder walks a running distance, backspace, outward from the threshold. At each step drawArray
 * turns a pattern string into a row of lights centred on x = 0, and positionArray moves that row
 * to the chosen end before adding it. Strobe layouts then call drawStrobes, which adds strobeCount
 * strobes from strobeStart onward, spaced by separation. Draw adds children without removing
 * earlier ones, and the builders overwrite separation, strobeStart and sometimes strobeCount.
 */
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    public class SYRITIARunwayApproachLights : PPath
    {
        /// <summary>
        /// Runway length; positionArray measures every row from half this value.
        /// </summary>
        private float length;
        private ApproachLightType lightType;
        /// <summary>
        /// True places lights on the +y end, using primaryOffset; false places them on the -y end,
        /// using secondaryOffset.
        /// </summary>
        private bool primary;
        /// <summary>
        /// Subtracted from half the length, so the row origin moves toward the runway centre. With
        /// length 1000, primaryOffset 50 and backspace 10, a row sits at y = 500 - 50 + 10 = 460.
        /// </summary>
        private float primaryOffset;
        private float secondaryOffset;
        /// <summary>
        /// Number of strobes drawStrobes adds. drawOdals and the FSVersion.FS9 rules in several
        /// builders overwrite it, and the new value persists in the field.
        /// </summary>
        private int strobeCount;
        /// <summary>
        /// Read only by drawOdals, which passes it on to the SYRITIARunwayReilLights child.
        /// </summary>
        private float width;
        /// <summary>
        /// First strobe position; drawStrobes advances it past each strobe, so afterwards it points
        /// one step beyond the last one.
        /// </summary>
        private float strobeStart;
        /// <summary>
        /// Spacing between rows and between strobes; every builder sets its own value before use,
        /// overriding the initial 100.
        /// </summary>
        private float separation = 100f;

        public SYRITIARunwayApproachLights(ApproachLightType pLightType, float pLength, float pWidth, float pPrimaryOffset, float pSecondaryOffset, int pStrobeCount, bool pPrimary)
        {
            this.lightType = pLightType;
            this.length = pLength;
            this.width = pWidth;
            this.primaryOffset = pPrimaryOffset;
            this.secondaryOffset = pSecondaryOffset;
            this.primary = pPrimary;
            this.strobeCount = pStrobeCount;
            this.Draw();
        }

        /// <summary>
        /// Salsf and Ssals share one builder, and Ssalr is drawn exactly as Malsr.
        /// NoApproachAssistance and any unlisted value add nothing.
        /// </summary>
        public void Draw()
        {
            switch (this.lightType)
            {
                case ApproachLightType.NoApproachAssistance:
                    break;
                case ApproachLightType.Odals:
                    this.drawOdals();
                    break;
                case ApproachLightType.Malsf:
                    this.drawMalsf();
                    break;
                case ApproachLightType.Malsr:
                    this.drawMalsr();
                    break;
                case ApproachLightType.Ssalf:
                    this.drawSsalf();
                    break;
                case ApproachLightType.Ssalr:
                    this.drawSsalr();
                    break;
                case ApproachLightType.Alsf1:
                    this.drawAlsf1();
                    break;
                case ApproachLightType.Alsf2:
                    this.drawAlsf2();
                    break;
                case ApproachLightType.Rail:
                    this.drawRail();
                    break;
                case ApproachLightType.Calvert1:
                    this.drawCalvert();
                    break;
                case ApproachLightType.Calvert2:
                    this.drawCalvert2();
                    break;
                case ApproachLightType.Mals:
                    this.drawMals();
                    break;
                case ApproachLightType.Sals:
                    this.drawSals();
                    break;
                case ApproachLightType.Salsf:
                case ApproachLightType.Ssals:
                    this.drawSsals();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Rows are placed at 10 and 25 (a half step), then seven rows at 55 through 235, the wide
        /// bar at 265, and fourteen rows from 295 to 685.
        /// </summary>
        private void drawAlsf1()
        {
            this.separation = 30f;
            float backspace = 10f;


            PPath newArray = this.drawArray("rrrrr         rrrrr");
            this.positionArray(newArray, backspace);

            backspace += (separation / 2);

            newArray = this.drawArray("rrr rrrrr rrr");
            this.positionArray(newArray, backspace);


            backspace += this.separation;

            for (int i = 0; i < 7; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwww wwwww wwwwwwww");
            this.positionArray(newArray, backspace);
            // Strobes start at the wide bar itself, so with separation 30 they fall at 265, 295,
            // 325, and so on.
            this.strobeStart = backspace;
            backspace += this.separation;
            for (int i = 0; i < 14; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }

            // Strobes are skipped when the count is zero or the target is FSVersion.FS9; unlike
            // the Mals family, no minimum count is applied here.
            if (this.strobeCount == 0) return;
            if (FSEnvironment.TargetVersion == FSVersion.FS9) return;
            this.drawStrobes();
        }

        /// <summary>
        /// Four red-and-white rows at 10, 40, 70 and 100, the bar at 130 where strobes start, four
        /// more rows at 160 to 250, the wide bar at 280, then fourteen rows from 310 to 700.
        /// </summary>
        private void drawAlsf2()
        {
            this.separation = 30f;
            float backspace = 10f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {


                newArray = this.drawArray("rrr     wwwww     rrr");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }

            newArray = this.drawArray("rrr www wwwww www rrr");
            this.positionArray(newArray, backspace);
            this.strobeStart = backspace;
            backspace += this.separation;

            for (int i = 0; i < 4; i++)
            {


                newArray = this.drawArray("rrr     wwwww     rrr");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwww wwwww wwwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 14; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }

            if (this.strobeCount == 0) return;
            if (FSEnvironment.TargetVersion == FSVersion.FS9) return;
            this.drawStrobes();
        }

        /// <summary>
        /// Draws 29 rows from 30 to 870, 30 apart, with no strobes; strobeCount and strobeStart are
        /// ignored. The rows run four singles, a 9-light bar, four singles, an 11-light bar, four
        /// pairs, an 11-light bar, four pairs, a gapped 21-character bar, four triples, that bar
        /// again, and four triples.
        /// </summary>
        private void drawCalvert()
        {
            this.separation = 30f;
            float backspace = 30f;


            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("w");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("w");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("ww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("ww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwww  www  wwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("www");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwww  www  wwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("www");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }




        }

        /// <summary>
        /// Same 29 rows and spacing as drawCalvert, without strobes. Only the first nine rows
        /// differ: they are 15-character red and white patterns instead of single lights and a
        /// 9-light bar.
        /// </summary>
        private void drawCalvert2()
        {
            this.separation = 30f;
            float backspace = 30f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("rrr    w    rrr");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("rrrwwwwwwwwwrrr");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("rrr    w    rrr");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("ww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("ww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwww  www  wwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("www");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwww  www  wwwwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("www");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
        }

        /// <summary>
        /// Rows at 60, 120, 180 and 240, the three-group bar at 300, then 360 and 420.
        /// </summary>
        private void drawMals()
        {
            this.separation = 60f;
            float backspace = 60f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwww  wwwww  wwwww");
            this.positionArray(newArray, backspace);
            // Strobes start on the bar row, so with three strobes they land at 300, 360 and 420.
            this.strobeStart = backspace;
            backspace += this.separation;
            for (int i = 0; i < 2; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }

            // A zero count draws no strobes. Under FSVersion.FS9, any count from 1 to 5 becomes
            // exactly 5 (for example 3 becomes 5, at 300 through 540), and larger counts are kept.
            if (this.strobeCount == 0) return;
            if (this.strobeCount <= 5 &&
                FSEnvironment.TargetVersion == FSVersion.FS9) this.strobeCount = 5;
            this.drawStrobes();
        }

        /// <summary>
        /// Same rows, strobe start and strobe rules as drawMals.
        /// </summary>
        private void drawMalsf()
        {
            this.separation = 60f;
            float backspace = 60f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwww  wwwww  wwwww");
            this.positionArray(newArray, backspace);
            this.strobeStart = backspace;
            backspace += this.separation;
            for (int i = 0; i < 2; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }

            if (this.strobeCount == 0) return;
            if (this.strobeCount <= 5 &&
                FSEnvironment.TargetVersion == FSVersion.FS9) this.strobeCount = 5;
            this.drawStrobes();
        }

        /// <summary>
        /// Its bar is 25 characters with wider gaps. strobeStart is set only after the last row, at
        /// 480, so strobes begin beyond the rows instead of on the bar.
        /// </summary>
        private void drawMalsr()
        {
            this.separation = 60f;
            float backspace = 60f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwww     wwwww     wwwww");
            this.positionArray(newArray, backspace);
            backspace += this.separation;
            for (int i = 0; i < 2; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            this.strobeStart = backspace;
            if (this.strobeCount == 0) return;
            if (this.strobeCount <= 5 &&
                FSEnvironment.TargetVersion == FSVersion.FS9) this.strobeCount = 5;
            this.drawStrobes();
        }

        /// <summary>
        /// Adds a SYRITIARunwayReilLights child and then places strobes directly, at 100, 200, 300
        /// and so on from the threshold. It draws no rows and ignores strobeStart.
        /// </summary>
        private void drawOdals()
        {
            SYRITIARunwayReilLights reilLights = new SYRITIARunwayReilLights(this.length, this.width,
                this.primaryOffset, this.secondaryOffset, this.primary);
            this.AddChild(reilLights);

            this.separation = 100f;
            float backspace = 100f;

            // This check does not depend on version or zero, so this type always gets at least
            // five strobes; a count of 0 or 3 becomes 5.
            if (this.strobeCount <= 5) this.strobeCount = 5;

            for (int i = 0; i < this.strobeCount; i++)
            {
                SYRITIAGroundStrobe strobe = new SYRITIAGroundStrobe(System.Drawing.Color.White);
                if (this.primary)
                {
                    // Same offset formula as positionArray, applied here to each strobe itself.
                    strobe.OffsetBy(0, this.length / 2 - this.primaryOffset + backspace);
                }
                else
                {
                    strobe.OffsetBy(0, -(this.length / 2 - this.secondaryOffset + backspace));
                }
                this.AddChild(strobe);
                backspace += this.separation;
            }



        }

        /// <summary>
        /// Strobes only, starting at 60 and spaced 60, with the same zero and FSVersion.FS9 rules
        /// as drawMals.
        /// </summary>
        private void drawRail()
        {
            this.separation = 60f;
            this.strobeStart = 60f;

            if (this.strobeCount == 0) return;
            if (this.strobeCount <= 5 &&
                FSEnvironment.TargetVersion == FSVersion.FS9) this.strobeCount = 5;
            this.drawStrobes();

        }

        /// <summary>
        /// Same opening rows as drawAlsf1, with the bar at 265 as strobe start, but only four rows
        /// follow it (295 to 385).
        /// </summary>
        private void drawSals()
        {
            this.separation = 30f;
            float backspace = 10f;


            PPath newArray = this.drawArray("rrrrr         rrrrr");
            this.positionArray(newArray, backspace);

            backspace += (this.separation / 2);

            newArray = this.drawArray("rrr rrrrr rrr");
            this.positionArray(newArray, backspace);


            backspace += this.separation;

            for (int i = 0; i < 7; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwwwwww wwwww wwwwwwww");
            this.positionArray(newArray, backspace);
            this.strobeStart = backspace;
            backspace += this.separation;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }

            if (this.strobeCount == 0) return;
            if (FSEnvironment.TargetVersion == FSVersion.FS9) return;
            this.drawStrobes();
        }

        /// <summary>
        /// Same rows, strobe start and strobe rules as drawMals.
        /// </summary>
        private void drawSsalf()
        {
            this.separation = 60f;
            float backspace = 60f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwww  wwwww  wwwww");
            this.positionArray(newArray, backspace);
            this.strobeStart = backspace;
            backspace += this.separation;
            for (int i = 0; i < 2; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            if (this.strobeCount == 0) return;
            if (this.strobeCount <= 5 &&
                FSEnvironment.TargetVersion == FSVersion.FS9) this.strobeCount = 5;
            this.drawStrobes();
        }

        private void drawSsalr()
        {
            this.drawMalsr();
        }

        /// <summary>
        /// Same rows, strobe start and strobe rules as drawMals; it serves both Salsf and Ssals.
        /// </summary>
        private void drawSsals()
        {

            this.separation = 60f;
            float backspace = 60f;

            PPath newArray;
            for (int i = 0; i < 4; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            newArray = this.drawArray("wwwww  wwwww  wwwww");
            this.positionArray(newArray, backspace);
            this.strobeStart = backspace;
            backspace += this.separation;
            for (int i = 0; i < 2; i++)
            {
                newArray = this.drawArray("wwwww");
                this.positionArray(newArray, backspace);
                backspace += this.separation;
            }
            if (this.strobeCount == 0) return;
            if (this.strobeCount <= 5 &&
                FSEnvironment.TargetVersion == FSVersion.FS9) this.strobeCount = 5;
            this.drawStrobes();

        }

        #region Drawing/Repetetive
        /// <summary>
        /// Every character becomes a light of size 0.5, placed 2 units right of the previous one. A
        /// space still adds a transparent light, so gaps keep their slots. Any character other than
        /// 'r', 'w' or space reuses the previous colour, which starts as white.
        /// </summary>
        private PPath drawArray(string pattern)
        {
            PPath array = new PPath();
            Color pointColor = System.Drawing.Color.White;
            int length = pattern.Length;
            float phaseX = 0F;
            // This local 2 is the spacing between lights within a row; it is unrelated to the
            // field of the same name, which spaces rows.
            float separation = 2F;
            float lightSize = 0.5F;
            for (int idx = 0; idx < length; idx++)
            {
                char chr = pattern[idx];
                switch (chr)
                {
                    case 'r':
                        pointColor = System.Drawing.Color.Red;
                        break;
                    case 'w':
                        pointColor = System.Drawing.Color.White;
                        break;
                    case ' ':
                        pointColor = System.Drawing.Color.Transparent;
                        break;
                }
                SYRITIAGroundLight vertex = new SYRITIAGroundLight(pointColor, lightSize);
                vertex.OffsetBy(phaseX, 0);
                array.AddChild(vertex);
                phaseX += separation;
            }
            // recenter
            float width = separation * (length - 1) / 2;
            // Centres the row on x = 0. For "wwwww", lights at 0, 2, 4, 6 and 8 shift by -4 to
            // span -4 to 4; for "ww" they land at -1 and 1. An empty pattern adds no lights and
            // shifts by +1.
            array.OffsetBy(-width, 0);
            return array;
        }

        private void drawStrobes()
        {

            for (int strobe = 0; strobe < this.strobeCount; strobe++)
            {
                SYRITIAGroundStrobe myStrobe = new SYRITIAGroundStrobe(System.Drawing.Color.White);
                // Each strobe passes through positionArray, so it gets the same end choice and y
                // formula as the rows.
                this.positionArray(myStrobe, this.strobeStart);
                // The field itself is advanced, so a second call would carry on from where the
                // first one stopped.
                this.strobeStart += this.separation;
            }

        }

        /// <summary>
        /// Sets y to length / 2 - offset + backspace on the primary end, and to the negative of
        /// that on the other end. With length 3000, secondaryOffset 0 and backspace 60, a row on
        /// the secondary end lands at y = -1560.
        /// </summary>
        private void positionArray(PPath newArray, float backspace)
        {
            if (this.primary)
                newArray.OffsetBy(0, this.length / 2 - this.primaryOffset + backspace);
            else
                newArray.OffsetBy(0, -(this.length / 2 - this.secondaryOffset + backspace));
            this.AddChild(newArray);

        }
        #endregion
    }
}
