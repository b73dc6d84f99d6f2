/*
 * Holds a snapshot of a servo amplifier's firmware version and revision strings so it can be saved
 * in a project file. There is one set of properties for A6 amplifiers and another for A7
 * amplifiers. Each device constructor reads the amplifier's VersionInfo and copies that series'
 * strings only when it holds the matching firmware-info type, so the other series' properties stay
 * null. Every property is a DataMember on a DataContract with IsReference set.
 * DataContractSerializer therefore writes each value under its property name in the fixed
 * namespace, and writes a shared instance once and references it elsewhere. Equals compares all
 * the strings pairwise, so two snapshots are equal only when every A6 and A7 value matches, nulls
 * included.
 */
using System;
using System.Runtime.Serialization;

namespace SampleProject.Model.ProjectFile
{
    /// <summary>
    /// ドライブバージョン情報
    /// </summary>
    [Serializable]
    [DataContract(IsReference = true, Namespace = "http://schemas.datacontract.org/2004/07/SampleProject.Model")]
    public class ServoAmpVersionInfo
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ServoAmpVersionInfo()
        {
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ServoAmpVersionInfo(Device.A6ServoAmp amp)
        {
            // The type pattern fails when VersionInfo is null or holds another firmware-info type,
            // such as the A7 one. The instance is then left with every property null, the same as
            // one built by the parameterless constructor. amp itself must not be null, because
            // VersionInfo is read before any check and a null amp throws NullReferenceException.
            if (amp.VersionInfo is DeviceInformation.FirmwareVersionInfo.A6FirmwareVersionInfo version)
            {
                // Each assignment copies one member of the A6 firmware info to the property of the
                // same name. A new A6 value needs a property marked [DataMember], a line here and
                // a term in Equals. Without the attribute the serializer skips it, because
                // DataContract members are opt-in, and without the Equals term two snapshots that
                // differ only in it compare equal.
                this.A6CPU1MainVer = version.A6CPU1MainVer;
                this.A6CPU1MainRev = version.A6CPU1MainRev;
                this.A6CPU1BootVer = version.A6CPU1BootVer;
                this.A6CPU1BootRev = version.A6CPU1BootRev;
                // The CPU2 main and boot pairs mirror the CPU1 pairs just above, each again taken
                // from the source member with the same name.
                this.A6CPU2MainVer = version.A6CPU2MainVer;
                this.A6CPU2MainRev = version.A6CPU2MainRev;
                this.A6CPU2BootVer = version.A6CPU2BootVer;
                this.A6CPU2BootRev = version.A6CPU2BootRev;
                // The FPGA has one version string but six revision strings, Rev1 to Rev6, and each
                // takes the source member with the same suffix.
                this.A6FPGAVer = version.A6FPGAVer;
                this.A6FPGARev1 = version.A6FPGARev1;
                this.A6FPGARev2 = version.A6FPGARev2;
                this.A6FPGARev3 = version.A6FPGARev3;
                this.A6FPGARev4 = version.A6FPGARev4;
                this.A6FPGARev5 = version.A6FPGARev5;
                this.A6FPGARev6 = version.A6FPGARev6;
                // No DataMember sets Order, so DataContractSerializer writes these properties
                // alphabetically rather than in this assignment or declaration order. Reordering
                // lines here or among the properties does not change the saved form, but renaming
                // a property does: data saved under the old name would no longer fill it on load.
                this.A6CPU1CommonVer = version.A6CPU1CommonVer;
                this.A6CPU1CommonRev = version.A6CPU1CommonRev;
                this.A6CPU2CommonVer = version.A6CPU2CommonVer;
                this.A6CPU2CommonRev = version.A6CPU2CommonRev;
                // The diagnostic pair is named Ver and Rec rather than Ver and Rev, on both the
                // source and the target side, so the names must be kept as they are.
                this.A6DiagVer = version.A6DiagVer;
                this.A6DiagRec = version.A6DiagRec;
                // The safety values follow: two CPUs, the FPGA and the boot program, each as a
                // version and revision pair.
                this.A6SafetyCPU1Ver = version.A6SafetyCPU1Ver;
                this.A6SafetyCPU1Rev = version.A6SafetyCPU1Rev;
                this.A6SafetyCPU2Ver = version.A6SafetyCPU2Ver;
                this.A6SafetyCPU2Rev = version.A6SafetyCPU2Rev;
                this.A6SafetyFPGAVer = version.A6SafetyFPGAVer;
                this.A6SafetyFPGARev = version.A6SafetyFPGARev;
                this.A6SafetyCPUBootVer = version.A6SafetyCPUBootVer;
                // No A7 property is touched here, so every A7 value of an A6-built snapshot is
                // null. When two such snapshots are compared, those nulls match and only the A6
                // values decide the result.
                this.A6SafetyCPUBootRev = version.A6SafetyCPUBootRev;
            }
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ServoAmpVersionInfo(Device.A7ServoAmp amp)
        {
            // This uses the same guard as the A6 constructor, but for the A7 firmware-info type.
            // An A6 firmware info or a null VersionInfo leaves every property null, and a null amp
            // throws when VersionInfo is read.
            if (amp.VersionInfo is DeviceInformation.FirmwareVersionInfo.A7FirmwareVersionInfo version)
            {
                // The A7 set is copied as the CPU1 boot and main pairs, then the binary-area
                // pairs, then CPU2 and the FPGA. Each line writes a distinct property, so the
                // order of these assignments does not affect the result.
                this.A7CPU1Boot1Ver = version.A7CPU1Boot1Ver;
                this.A7CPU1Boot1Rev = version.A7CPU1Boot1Rev;
                this.A7CPU1Boot2Ver = version.A7CPU1Boot2Ver;
                this.A7CPU1Boot2Rev = version.A7CPU1Boot2Rev;
                this.A7CPU1MainVer = version.A7CPU1MainVer;
                this.A7CPU1MainRev = version.A7CPU1MainRev;
                // Each FB-prefixed pair copies the version and revision of one binary area. The
                // number in the name is carried over unchanged, so FB000 on the source fills only
                // FB000 here.
                this.A7FB000Ver = version.A7FB000Ver;
                this.A7FB000Rev = version.A7FB000Rev;
                this.A7FB200Ver = version.A7FB200Ver;
                this.A7FB200Rev = version.A7FB200Rev;
                this.A7FB201Ver = version.A7FB201Ver;
                this.A7FB201Rev = version.A7FB201Rev;
                this.A7FB202Ver = version.A7FB202Ver;
                this.A7FB202Rev = version.A7FB202Rev;
                this.A7FB203Ver = version.A7FB203Ver;
                this.A7FB203Rev = version.A7FB203Rev;
                this.A7FB204Ver = version.A7FB204Ver;
                this.A7FB204Rev = version.A7FB204Rev;
                this.A7FB205Ver = version.A7FB205Ver;
                this.A7FB205Rev = version.A7FB205Rev;
                this.A7FB300Ver = version.A7FB300Ver;
                this.A7FB300Rev = version.A7FB300Rev;
                this.A7FB301Ver = version.A7FB301Ver;
                this.A7FB301Rev = version.A7FB301Rev;
                this.A7FB302Ver = version.A7FB302Ver;
                this.A7FB302Rev = version.A7FB302Rev;
                this.A7FB303Ver = version.A7FB303Ver;
                this.A7FB303Rev = version.A7FB303Rev;
                this.A7FB304Ver = version.A7FB304Ver;
                this.A7FB304Rev = version.A7FB304Rev;
                this.A7FB305Ver = version.A7FB305Ver;
                this.A7FB305Rev = version.A7FB305Rev;
                // FB001 to FB003, FB100, FB101 and FB400 come after the FB3xx group, matching the
                // order in which the properties are declared. Only the member names tie source to
                // target.
                this.A7FB001Ver = version.A7FB001Ver;
                this.A7FB001Rev = version.A7FB001Rev;
                this.A7FB002Ver = version.A7FB002Ver;
                this.A7FB002Rev = version.A7FB002Rev;
                this.A7FB003Ver = version.A7FB003Ver;
                this.A7FB003Rev = version.A7FB003Rev;
                this.A7FB100Ver = version.A7FB100Ver;
                this.A7FB100Rev = version.A7FB100Rev;
                this.A7FB101Ver = version.A7FB101Ver;
                this.A7FB101Rev = version.A7FB101Rev;
                this.A7FB400Ver = version.A7FB400Ver;
                this.A7FB400Rev = version.A7FB400Rev;
                // CPU2 contributes main, boot 1 and boot 2 pairs, mirroring the CPU1 set at the
                // start of this block.
                this.A7CPU2MainVer = version.A7CPU2MainVer;
                this.A7CPU2MainRev = version.A7CPU2MainRev;
                this.A7CPU2Boot1Ver = version.A7CPU2Boot1Ver;
                this.A7CPU2Boot1Rev = version.A7CPU2Boot1Rev;
                this.A7CPU2Boot2Ver = version.A7CPU2Boot2Ver;
                this.A7CPU2Boot2Rev = version.A7CPU2Boot2Rev;
                this.A7FPGAVer = version.A7FPGAVer;
                // The A7 FPGA has a single revision string, unlike the six revisions kept for A6.
                // No A6 property is set by this constructor, so all of them remain null.
                this.A7FPGARev = version.A7FPGARev;
            }
        }

        /// <summary>
        /// A6 CPU1本体プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6CPU1MainVer { get; set; }

        /// <summary>
        /// A6 CPU1本体プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6CPU1MainRev { get; set; }

        /// <summary>
        /// A6 CPU1ブートプログラムバージョン
        /// </summary>
        [DataMember]
        public string A6CPU1BootVer { get; set; }

        /// <summary>
        /// A6 CPU1ブートプログラムのリビジョン
        /// </summary>
        [DataMember]
        public string A6CPU1BootRev { get; set; }

        /// <summary>
        /// A6 CPU2本体プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6CPU2MainVer { get; set; }

        /// <summary>
        /// A6 CPU2本体プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6CPU2MainRev { get; set; }

        /// <summary>
        /// A6 CPU2ブートプログラムバージョン
        /// </summary>
        [DataMember]
        public string A6CPU2BootVer { get; set; }

        /// <summary>
        /// A6 CPU2ブートプログラムのリビジョン
        /// </summary>
        [DataMember]
        public string A6CPU2BootRev { get; set; }

        /// <summary>
        /// A6 FPGAプログラムバージョン
        /// </summary>
        [DataMember]
        public string A6FPGAVer { get; set; }

        /// <summary>
        /// A6 FPGAプログラムリビジョン(AB00h)
        /// </summary>
        [DataMember]
        public string A6FPGARev1 { get; set; }

        /// <summary>
        /// A6 FPGAプログラムリビジョン(B200h)
        /// </summary>
        [DataMember]
        public string A6FPGARev2 { get; set; }

        /// <summary>
        /// A6 FPGAプログラムリビジョン(B300h)
        /// </summary>
        [DataMember]
        public string A6FPGARev3 { get; set; }

        /// <summary>
        /// A6 FPGAプログラムリビジョン(B900h)
        /// </summary>
        [DataMember]
        public string A6FPGARev4 { get; set; }

        /// <summary>
        /// A6 FPGAプログラムリビジョン(BA00h)
        /// </summary>
        [DataMember]
        public string A6FPGARev5 { get; set; }

        /// <summary>
        /// A6 FPGAプログラムリビジョン(BC00h)
        /// </summary>
        [DataMember]
        public string A6FPGARev6 { get; set; }

        /// <summary>
        /// A6 CPU1共通プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6CPU1CommonVer { get; set; }

        /// <summary>
        /// A6 CPU1共通プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6CPU1CommonRev { get; set; }

        /// <summary>
        /// A6 CPU2共通プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6CPU2CommonVer { get; set; }

        /// <summary>
        /// A6 CPU2共通プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6CPU2CommonRev { get; set; }

        /// <summary>
        /// A6 診断プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6DiagVer { get; set; }

        /// <summary>
        /// A6 診断プログラムレコードバージョン
        /// </summary>
        [DataMember]
        public string A6DiagRec { get; set; }

        /// <summary>
        /// A6 セーフティCPU1プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6SafetyCPU1Ver { get; set; }

        /// <summary>
        /// A6 セーフティCPU1プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6SafetyCPU1Rev { get; set; }

        /// <summary>
        /// A6 セーフティCPU2プログラムバージョン
        /// </summary>
        [DataMember]
        public string A6SafetyCPU2Ver { get; set; }

        /// <summary>
        /// A6 セーフティCPU2プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6SafetyCPU2Rev { get; set; }

        /// <summary>
        /// A6 セーフティFPGAプログラムバージョン
        /// </summary>
        [DataMember]
        public string A6SafetyFPGAVer { get; set; }

        /// <summary>
        /// A6 セーフティFPGAプログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6SafetyFPGARev { get; set; }

        /// <summary>
        /// A6 セーフティブートプログラムバージョン
        /// </summary>
        [DataMember]
        public string A6SafetyCPUBootVer { get; set; }

        /// <summary>
        /// A6 セーフティブートプログラムリビジョン
        /// </summary>
        [DataMember]
        public string A6SafetyCPUBootRev { get; set; }

        /// <summary>
        /// A7 CPU1ブート1プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7CPU1Boot1Ver { get; set; }

        /// <summary>
        /// A7 CPU1ブート1プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7CPU1Boot1Rev { get; set; }

        /// <summary>
        /// A7 CPU1ブート2プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7CPU1Boot2Ver { get; set; }

        /// <summary>
        /// A7 CPU1ブート2プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7CPU1Boot2Rev { get; set; }

        /// <summary>
        /// A7 CPU1本体プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7CPU1MainVer { get; set; }

        /// <summary>
        /// A7 CPU1本体プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7CPU1MainRev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(B000h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB000Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(B000h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB000Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(B200h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB200Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(B200h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB200Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域2(B201h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB201Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域2(B201h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB201Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域3(B202h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB202Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域3(B202h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB202Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域4(B203h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB203Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域4(B203h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB203Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域5(B204h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB204Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域5(B204h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB204Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域6(B205h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB205Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域6(B205h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB205Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(B300h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB300Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(B300h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB300Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(B301h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB301Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(B301h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB301Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域2(B302h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB302Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域2(B302h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB302Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域3(B303h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB303Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域3(B303h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB303Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域4(B304h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB304Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域4(B304h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB304Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域5(B305h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB305Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域5(B305h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB305Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(FB001h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB001Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(FB001h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB001Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(FB002h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB002Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(FB002h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB002Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域2(FB003h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB003Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域2(FB003h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB003Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(FB100h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB100Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(FB100h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB100Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(FB101h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB101Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域1(FB101h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB101Rev { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(FB400h～)プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FB400Ver { get; set; }

        /// <summary>
        /// A7 CPU1 バイナリ領域(FB400h～)プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FB400Rev { get; set; }

        /// <summary>
        /// A7 CPU2本体プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7CPU2MainVer { get; set; }

        /// <summary>
        /// A7 CPU2本体プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7CPU2MainRev { get; set; }

        /// <summary>
        /// A7 CPU2ブート1プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7CPU2Boot1Ver { get; set; }

        /// <summary>
        /// A7 CPU2ブート1プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7CPU2Boot1Rev { get; set; }

        /// <summary>
        /// A7 CPU2ブート2プログラムバージョン
        /// </summary>
        [DataMember]
        public string A7CPU2Boot2Ver { get; set; }

        /// <summary>
        /// A7 CPU2ブート2プログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7CPU2Boot2Rev { get; set; }

        /// <summary>
        /// A7 FPGAプログラムバージョン
        /// </summary>
        [DataMember]
        public string A7FPGAVer { get; set; }

        /// <summary>
        /// A7 FPGAプログラムリビジョン
        /// </summary>
        [DataMember]
        public string A7FPGARev { get; set; }

        /// <summary>
        /// オブジェクトを比較します。
        /// </summary>
        /// <param name="obj">比較したいオブジェクト</param>
        /// <returns>比較結果</returns>
        public override bool Equals(object obj)
        {
            // The type pattern rejects null and any object that is not a ServoAmpVersionInfo, and
            // those cases fall through to false below. An instance of a derived type would pass.
            if (obj is ServoAmpVersionInfo other)
            {
                // String == is an ordinal, case-sensitive comparison in which null equals only
                // null, so null and an empty string count as different. The && chain stops at the
                // first mismatch. For example, two A6-built snapshots that differ only in
                // A6FPGARev3 compare false. Two built from identical A6 firmware compare true,
                // because all their A7 values are null on both sides.
                return this.A6CPU1MainVer == other.A6CPU1MainVer &&
                        this.A6CPU1MainRev == other.A6CPU1MainRev &&
                        this.A6CPU1BootVer == other.A6CPU1BootVer &&
                        this.A6CPU1BootRev == other.A6CPU1BootRev &&
                        this.A6CPU2MainVer == other.A6CPU2MainVer &&
                        this.A6CPU2MainRev == other.A6CPU2MainRev &&
                        this.A6CPU2BootVer == other.A6CPU2BootVer &&
                        this.A6CPU2BootRev == other.A6CPU2BootRev &&
                        this.A6FPGAVer == other.A6FPGAVer &&
                        this.A6FPGARev1 == other.A6FPGARev1 &&
                        this.A6FPGARev2 == other.A6FPGARev2 &&
                        this.A6FPGARev3 == other.A6FPGARev3 &&
                        this.A6FPGARev4 == other.A6FPGARev4 &&
                        this.A6FPGARev5 == other.A6FPGARev5 &&
                        this.A6FPGARev6 == other.A6FPGARev6 &&
                        this.A6CPU1CommonVer == other.A6CPU1CommonVer &&
                        this.A6CPU1CommonRev == other.A6CPU1CommonRev &&
                        this.A6CPU2CommonVer == other.A6CPU2CommonVer &&
                        this.A6CPU2CommonRev == other.A6CPU2CommonRev &&
                        this.A6DiagVer == other.A6DiagVer &&
                        this.A6DiagRec == other.A6DiagRec &&
                        this.A6SafetyCPU1Ver == other.A6SafetyCPU1Ver &&
                        this.A6SafetyCPU1Rev == other.A6SafetyCPU1Rev &&
                        this.A6SafetyCPU2Ver == other.A6SafetyCPU2Ver &&
                        this.A6SafetyCPU2Rev == other.A6SafetyCPU2Rev &&
                        this.A6SafetyFPGAVer == other.A6SafetyFPGAVer &&
                        this.A6SafetyFPGARev == other.A6SafetyFPGARev &&
                        this.A6SafetyCPUBootVer == other.A6SafetyCPUBootVer &&
                        this.A6SafetyCPUBootRev == other.A6SafetyCPUBootRev &&
                        this.A7CPU1Boot1Ver == other.A7CPU1Boot1Ver &&
                        this.A7CPU1Boot1Rev == other.A7CPU1Boot1Rev &&
                        this.A7CPU1Boot2Ver == other.A7CPU1Boot2Ver &&
                        this.A7CPU1Boot2Rev == other.A7CPU1Boot2Rev &&
                        this.A7CPU1MainVer == other.A7CPU1MainVer &&
                        this.A7CPU1MainRev == other.A7CPU1MainRev &&
                        this.A7FB000Ver == other.A7FB000Ver &&
                        this.A7FB000Rev == other.A7FB000Rev &&
                        this.A7FB200Ver == other.A7FB200Ver &&
                        this.A7FB200Rev == other.A7FB200Rev &&
                        this.A7FB201Ver == other.A7FB201Ver &&
                        this.A7FB201Rev == other.A7FB201Rev &&
                        this.A7FB202Ver == other.A7FB202Ver &&
                        this.A7FB202Rev == other.A7FB202Rev &&
                        this.A7FB203Ver == other.A7FB203Ver &&
                        this.A7FB203Rev == other.A7FB203Rev &&
                        this.A7FB204Ver == other.A7FB204Ver &&
                        this.A7FB204Rev == other.A7FB204Rev &&
                        this.A7FB205Ver == other.A7FB205Ver &&
                        this.A7FB205Rev == other.A7FB205Rev &&
                        this.A7FB300Ver == other.A7FB300Ver &&
                        this.A7FB300Rev == other.A7FB300Rev &&
                        this.A7FB301Ver == other.A7FB301Ver &&
                        this.A7FB301Rev == other.A7FB301Rev &&
                        this.A7FB302Ver == other.A7FB302Ver &&
                        this.A7FB302Rev == other.A7FB302Rev &&
                        this.A7FB303Ver == other.A7FB303Ver &&
                        this.A7FB303Rev == other.A7FB303Rev &&
                        this.A7FB304Ver == other.A7FB304Ver &&
                        this.A7FB304Rev == other.A7FB304Rev &&
                        this.A7FB305Ver == other.A7FB305Ver &&
                        this.A7FB305Rev == other.A7FB305Rev &&
                        this.A7FB001Ver == other.A7FB001Ver &&
                        this.A7FB001Rev == other.A7FB001Rev &&
                        this.A7FB002Ver == other.A7FB002Ver &&
                        this.A7FB002Rev == other.A7FB002Rev &&
                        this.A7FB003Ver == other.A7FB003Ver &&
                        this.A7FB003Rev == other.A7FB003Rev &&
                        this.A7FB100Ver == other.A7FB100Ver &&
                        this.A7FB100Rev == other.A7FB100Rev &&
                        this.A7FB101Ver == other.A7FB101Ver &&
                        this.A7FB101Rev == other.A7FB101Rev &&
                        this.A7FB400Ver == other.A7FB400Ver &&
                        this.A7FB400Rev == other.A7FB400Rev &&
                        this.A7CPU2MainVer == other.A7CPU2MainVer &&
                        this.A7CPU2MainRev == other.A7CPU2MainRev &&
                        this.A7CPU2Boot1Ver == other.A7CPU2Boot1Ver &&
                        this.A7CPU2Boot1Rev == other.A7CPU2Boot1Rev &&
                        this.A7CPU2Boot2Ver == other.A7CPU2Boot2Ver &&
                        this.A7CPU2Boot2Rev == other.A7CPU2Boot2Rev &&
                        this.A7FPGAVer == other.A7FPGAVer &&
                        this.A7FPGARev == other.A7FPGARev;
            }
            return false;
        }

        /// <summary>
        /// 基本ハッシュ関数として機能します。
        /// </summary>
        /// <returns>このインスタンスのハッシュ コード</returns>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
