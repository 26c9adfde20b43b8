Namespace f
    ' The encoded string table and its getters are not part of these sources. Each getter the
    ' files call is declared here so that they compile; none is decoded, so each returns an
    ' empty string.
    Partial Friend NotInheritable Class hx

        Friend Shared Function cox() As String
            Return String.Empty
        End Function
        Friend Shared Function cpi() As String
            Return String.Empty
        End Function
        Friend Shared Function cpj() As String
            Return String.Empty
        End Function
        Friend Shared Function cpk() As String
            Return String.Empty
        End Function
        Friend Shared Function cpl() As String
            Return String.Empty
        End Function
        Friend Shared Function cpm() As String
            Return String.Empty
        End Function
        Friend Shared Function cpn() As String
            Return String.Empty
        End Function
        Friend Shared Function cpo() As String
            Return String.Empty
        End Function
        Friend Shared Function cpp() As String
            Return String.Empty
        End Function
        Friend Shared Function cpq() As String
            Return String.Empty
        End Function
        Friend Shared Function cpr() As String
            Return String.Empty
        End Function
        Friend Shared Function cps() As String
            Return String.Empty
        End Function
        Friend Shared Function cpt() As String
            Return String.Empty
        End Function
        Friend Shared Function cpu() As String
            Return String.Empty
        End Function
        Friend Shared Function cqx() As String
            Return String.Empty
        End Function
        Friend Shared Function csf() As String
            Return String.Empty
        End Function
        Friend Shared Function csh() As String
            Return String.Empty
        End Function
        Friend Shared Function csr() As String
            Return String.Empty
        End Function
        Friend Shared Function ctr() As String
            Return String.Empty
        End Function
        Friend Shared Function ctt() As String
            Return String.Empty
        End Function
        Friend Shared Function cuh() As String
            Return String.Empty
        End Function
        Friend Shared Function cuj() As String
            Return String.Empty
        End Function
        Friend Shared Function cvh() As String
            Return String.Empty
        End Function
        Friend Shared Function cvm() As String
            Return String.Empty
        End Function
        Friend Shared Function cwc() As String
            Return String.Empty
        End Function
        Friend Shared Function cwd() As String
            Return String.Empty
        End Function
        Friend Shared Function cxm() As String
            Return String.Empty
        End Function
        Friend Shared Function cxo() As String
            Return String.Empty
        End Function
        Friend Shared Function cxq() As String
            Return String.Empty
        End Function
        Friend Shared Function cxr() As String
            Return String.Empty
        End Function
        Friend Shared Function cyx() As String
            Return String.Empty
        End Function
        Friend Shared Function czs() As String
            Return String.Empty
        End Function
        Friend Shared Function dbk() As String
            Return String.Empty
        End Function
        Friend Shared Function dcn() As String
            Return String.Empty
        End Function
        Friend Shared Function dco() As String
            Return String.Empty
        End Function
        Friend Shared Function dcp() As String
            Return String.Empty
        End Function
        Friend Shared Function dcq() As String
            Return String.Empty
        End Function
        Friend Shared Function dcr() As String
            Return String.Empty
        End Function
        Friend Shared Function dcs() As String
            Return String.Empty
        End Function
        Friend Shared Function dct() As String
            Return String.Empty
        End Function
        Friend Shared Function dcu() As String
            Return String.Empty
        End Function
        Friend Shared Function dcv() As String
            Return String.Empty
        End Function
        Friend Shared Function dcw() As String
            Return String.Empty
        End Function
        Friend Shared Function dcx() As String
            Return String.Empty
        End Function
        Friend Shared Function dcy() As String
            Return String.Empty
        End Function
        Friend Shared Function dcz() As String
            Return String.Empty
        End Function
        Friend Shared Function dda() As String
            Return String.Empty
        End Function
        Friend Shared Function ddb() As String
            Return String.Empty
        End Function
        Friend Shared Function ddc() As String
            Return String.Empty
        End Function
        Friend Shared Function ddd() As String
            Return String.Empty
        End Function
        Friend Shared Function dde() As String
            Return String.Empty
        End Function
        Friend Shared Function ddf() As String
            Return String.Empty
        End Function
        Friend Shared Function ddg() As String
            Return String.Empty
        End Function
        Friend Shared Function ddh() As String
            Return String.Empty
        End Function
        Friend Shared Function ddi() As String
            Return String.Empty
        End Function
        Friend Shared Function ddj() As String
            Return String.Empty
        End Function
        Friend Shared Function ddk() As String
            Return String.Empty
        End Function
        Friend Shared Function ddl() As String
            Return String.Empty
        End Function
        Friend Shared Function ddm() As String
            Return String.Empty
        End Function
        Friend Shared Function ddn() As String
            Return String.Empty
        End Function
        Friend Shared Function ddo() As String
            Return String.Empty
        End Function
        Friend Shared Function def() As String
            Return String.Empty
        End Function
        Friend Shared Function deg() As String
            Return String.Empty
        End Function
        Friend Shared Function deh() As String
            Return String.Empty
        End Function
        Friend Shared Function deq() As String
            Return String.Empty
        End Function
        Friend Shared Function der() As String
            Return String.Empty
        End Function
        Friend Shared Function dex() As String
            Return String.Empty
        End Function
        Friend Shared Function dhf() As String
            Return String.Empty
        End Function
        Friend Shared Function dhg() As String
            Return String.Empty
        End Function
        Friend Shared Function dhh() As String
            Return String.Empty
        End Function
        Friend Shared Function dhi() As String
            Return String.Empty
        End Function
        Friend Shared Function dho() As String
            Return String.Empty
        End Function
        Friend Shared Function dhp() As String
            Return String.Empty
        End Function
        Friend Shared Function dhq() As String
            Return String.Empty
        End Function
        Friend Shared Function dhr() As String
            Return String.Empty
        End Function
        Friend Shared Function djf() As String
            Return String.Empty
        End Function
        Friend Shared Function djg() As String
            Return String.Empty
        End Function
        Friend Shared Function djh() As String
            Return String.Empty
        End Function
        Friend Shared Function dji() As String
            Return String.Empty
        End Function
        Friend Shared Function drc() As String
            Return String.Empty
        End Function
        Friend Shared Function drn() As String
            Return String.Empty
        End Function
        Friend Shared Function dro() As String
            Return String.Empty
        End Function
        Friend Shared Function drp() As String
            Return String.Empty
        End Function
        Friend Shared Function drq() As String
            Return String.Empty
        End Function
        Friend Shared Function drr() As String
            Return String.Empty
        End Function
        Friend Shared Function drs() As String
            Return String.Empty
        End Function
        Friend Shared Function drt() As String
            Return String.Empty
        End Function
        Friend Shared Function dru() As String
            Return String.Empty
        End Function
        Friend Shared Function drv() As String
            Return String.Empty
        End Function
        Friend Shared Function drw() As String
            Return String.Empty
        End Function
        Friend Shared Function drx() As String
            Return String.Empty
        End Function
        Friend Shared Function dry() As String
            Return String.Empty
        End Function
        Friend Shared Function drz() As String
            Return String.Empty
        End Function
        Friend Shared Function dsa() As String
            Return String.Empty
        End Function
        Friend Shared Function dsb() As String
            Return String.Empty
        End Function
        Friend Shared Function dsc() As String
            Return String.Empty
        End Function
        Friend Shared Function dsd() As String
            Return String.Empty
        End Function
        Friend Shared Function dse() As String
            Return String.Empty
        End Function
        Friend Shared Function dsf() As String
            Return String.Empty
        End Function
        Friend Shared Function dsg() As String
            Return String.Empty
        End Function
        Friend Shared Function dsh() As String
            Return String.Empty
        End Function
        Friend Shared Function dsi() As String
            Return String.Empty
        End Function
        Friend Shared Function dsj() As String
            Return String.Empty
        End Function
        Friend Shared Function dsk() As String
            Return String.Empty
        End Function
        Friend Shared Function dsl() As String
            Return String.Empty
        End Function
        Friend Shared Function dsm() As String
            Return String.Empty
        End Function
        Friend Shared Function dsn() As String
            Return String.Empty
        End Function
        Friend Shared Function dso() As String
            Return String.Empty
        End Function
        Friend Shared Function dsp() As String
            Return String.Empty
        End Function
        Friend Shared Function dsq() As String
            Return String.Empty
        End Function
        Friend Shared Function dsr() As String
            Return String.Empty
        End Function
        Friend Shared Function dss() As String
            Return String.Empty
        End Function
        Friend Shared Function dst() As String
            Return String.Empty
        End Function
        Friend Shared Function dsu() As String
            Return String.Empty
        End Function
        Friend Shared Function dsv() As String
            Return String.Empty
        End Function
        Friend Shared Function dsw() As String
            Return String.Empty
        End Function
        Friend Shared Function dsx() As String
            Return String.Empty
        End Function
        Friend Shared Function dsy() As String
            Return String.Empty
        End Function
        Friend Shared Function dsz() As String
            Return String.Empty
        End Function
        Friend Shared Function dta() As String
            Return String.Empty
        End Function
        Friend Shared Function dtb() As String
            Return String.Empty
        End Function
        Friend Shared Function dtc() As String
            Return String.Empty
        End Function
        Friend Shared Function dtd() As String
            Return String.Empty
        End Function
        Friend Shared Function dte() As String
            Return String.Empty
        End Function
        Friend Shared Function dtf() As String
            Return String.Empty
        End Function
        Friend Shared Function dtg() As String
            Return String.Empty
        End Function
        Friend Shared Function dth() As String
            Return String.Empty
        End Function
        Friend Shared Function dti() As String
            Return String.Empty
        End Function
        Friend Shared Function dtj() As String
            Return String.Empty
        End Function
        Friend Shared Function dtk() As String
            Return String.Empty
        End Function
        Friend Shared Function dtl() As String
            Return String.Empty
        End Function
        Friend Shared Function dtm() As String
            Return String.Empty
        End Function
        Friend Shared Function dtn() As String
            Return String.Empty
        End Function
        Friend Shared Function dto() As String
            Return String.Empty
        End Function
        Friend Shared Function dtp() As String
            Return String.Empty
        End Function
        Friend Shared Function dtq() As String
            Return String.Empty
        End Function
        Friend Shared Function dtr() As String
            Return String.Empty
        End Function
        Friend Shared Function dts() As String
            Return String.Empty
        End Function
        Friend Shared Function dtt() As String
            Return String.Empty
        End Function
        Friend Shared Function dtu() As String
            Return String.Empty
        End Function
        Friend Shared Function dtv() As String
            Return String.Empty
        End Function
        Friend Shared Function dtw() As String
            Return String.Empty
        End Function
        Friend Shared Function dtx() As String
            Return String.Empty
        End Function
        Friend Shared Function dty() As String
            Return String.Empty
        End Function
        Friend Shared Function dtz() As String
            Return String.Empty
        End Function
        Friend Shared Function dua() As String
            Return String.Empty
        End Function
        Friend Shared Function dub() As String
            Return String.Empty
        End Function
        Friend Shared Function duc() As String
            Return String.Empty
        End Function
        Friend Shared Function dud() As String
            Return String.Empty
        End Function
        Friend Shared Function due() As String
            Return String.Empty
        End Function
        Friend Shared Function duf() As String
            Return String.Empty
        End Function
        Friend Shared Function dug() As String
            Return String.Empty
        End Function
        Friend Shared Function duh() As String
            Return String.Empty
        End Function
        Friend Shared Function dui() As String
            Return String.Empty
        End Function
        Friend Shared Function duj() As String
            Return String.Empty
        End Function
        Friend Shared Function duk() As String
            Return String.Empty
        End Function
        Friend Shared Function dul() As String
            Return String.Empty
        End Function
        Friend Shared Function dum() As String
            Return String.Empty
        End Function
        Friend Shared Function dun() As String
            Return String.Empty
        End Function
        Friend Shared Function duo() As String
            Return String.Empty
        End Function
        Friend Shared Function dup() As String
            Return String.Empty
        End Function
        Friend Shared Function duq() As String
            Return String.Empty
        End Function
        Friend Shared Function dur() As String
            Return String.Empty
        End Function
        Friend Shared Function dus() As String
            Return String.Empty
        End Function
        Friend Shared Function dut() As String
            Return String.Empty
        End Function
        Friend Shared Function duu() As String
            Return String.Empty
        End Function
        Friend Shared Function duv() As String
            Return String.Empty
        End Function
        Friend Shared Function duw() As String
            Return String.Empty
        End Function
        Friend Shared Function dux() As String
            Return String.Empty
        End Function
        Friend Shared Function duy() As String
            Return String.Empty
        End Function
        Friend Shared Function duz() As String
            Return String.Empty
        End Function
        Friend Shared Function dva() As String
            Return String.Empty
        End Function
        Friend Shared Function dvb() As String
            Return String.Empty
        End Function
        Friend Shared Function dvc() As String
            Return String.Empty
        End Function
        Friend Shared Function dvd() As String
            Return String.Empty
        End Function
        Friend Shared Function dve() As String
            Return String.Empty
        End Function
        Friend Shared Function dvf() As String
            Return String.Empty
        End Function
        Friend Shared Function dvg() As String
            Return String.Empty
        End Function
        Friend Shared Function dvh() As String
            Return String.Empty
        End Function
        Friend Shared Function dvv() As String
            Return String.Empty
        End Function
        Friend Shared Function dvw() As String
            Return String.Empty
        End Function
        Friend Shared Function dvx() As String
            Return String.Empty
        End Function
        Friend Shared Function dvy() As String
            Return String.Empty
        End Function
        Friend Shared Function dvz() As String
            Return String.Empty
        End Function
        Friend Shared Function dwa() As String
            Return String.Empty
        End Function
        Friend Shared Function dwb() As String
            Return String.Empty
        End Function
        Friend Shared Function dwc() As String
            Return String.Empty
        End Function
        Friend Shared Function dwd() As String
            Return String.Empty
        End Function
        Friend Shared Function dwe() As String
            Return String.Empty
        End Function
        Friend Shared Function dwf() As String
            Return String.Empty
        End Function
        Friend Shared Function dwg() As String
            Return String.Empty
        End Function
        Friend Shared Function dwh() As String
            Return String.Empty
        End Function
        Friend Shared Function dwi() As String
            Return String.Empty
        End Function
        Friend Shared Function dwj() As String
            Return String.Empty
        End Function
        Friend Shared Function dwk() As String
            Return String.Empty
        End Function
        Friend Shared Function dwl() As String
            Return String.Empty
        End Function
        Friend Shared Function dwm() As String
            Return String.Empty
        End Function
        Friend Shared Function dwn() As String
            Return String.Empty
        End Function
        Friend Shared Function dwo() As String
            Return String.Empty
        End Function
        Friend Shared Function dwp() As String
            Return String.Empty
        End Function
        Friend Shared Function dwq() As String
            Return String.Empty
        End Function
        Friend Shared Function dwr() As String
            Return String.Empty
        End Function
        Friend Shared Function dws() As String
            Return String.Empty
        End Function
        Friend Shared Function dwt() As String
            Return String.Empty
        End Function
        Friend Shared Function dwu() As String
            Return String.Empty
        End Function
        Friend Shared Function dwv() As String
            Return String.Empty
        End Function
        Friend Shared Function dww() As String
            Return String.Empty
        End Function
        Friend Shared Function dwx() As String
            Return String.Empty
        End Function
        Friend Shared Function dwy() As String
            Return String.Empty
        End Function
        Friend Shared Function dwz() As String
            Return String.Empty
        End Function
        Friend Shared Function dxa() As String
            Return String.Empty
        End Function
        Friend Shared Function dxb() As String
            Return String.Empty
        End Function
        Friend Shared Function dxc() As String
            Return String.Empty
        End Function
        Friend Shared Function dxd() As String
            Return String.Empty
        End Function
        Friend Shared Function dxe() As String
            Return String.Empty
        End Function
        Friend Shared Function eat() As String
            Return String.Empty
        End Function
        Friend Shared Function eau() As String
            Return String.Empty
        End Function
        Friend Shared Function eav() As String
            Return String.Empty
        End Function
        Friend Shared Function eaw() As String
            Return String.Empty
        End Function
        Friend Shared Function eax() As String
            Return String.Empty
        End Function
        Friend Shared Function eay() As String
            Return String.Empty
        End Function
        Friend Shared Function eaz() As String
            Return String.Empty
        End Function
        Friend Shared Function eba() As String
            Return String.Empty
        End Function
        Friend Shared Function ebb() As String
            Return String.Empty
        End Function
        Friend Shared Function ebc() As String
            Return String.Empty
        End Function
        Friend Shared Function ebd() As String
            Return String.Empty
        End Function
        Friend Shared Function ebe() As String
            Return String.Empty
        End Function
        Friend Shared Function ebf() As String
            Return String.Empty
        End Function
        Friend Shared Function ebg() As String
            Return String.Empty
        End Function
        Friend Shared Function ebh() As String
            Return String.Empty
        End Function
        Friend Shared Function ebi() As String
            Return String.Empty
        End Function
        Friend Shared Function ebj() As String
            Return String.Empty
        End Function
        Friend Shared Function ebl() As String
            Return String.Empty
        End Function
        Friend Shared Function ebm() As String
            Return String.Empty
        End Function
        Friend Shared Function ebn() As String
            Return String.Empty
        End Function
        Friend Shared Function ebo() As String
            Return String.Empty
        End Function
        Friend Shared Function ebp() As String
            Return String.Empty
        End Function
        Friend Shared Function ebq() As String
            Return String.Empty
        End Function
        Friend Shared Function ebr() As String
            Return String.Empty
        End Function
        Friend Shared Function ebs() As String
            Return String.Empty
        End Function
        Friend Shared Function ebt() As String
            Return String.Empty
        End Function
        Friend Shared Function ebu() As String
            Return String.Empty
        End Function
        Friend Shared Function ebv() As String
            Return String.Empty
        End Function
        Friend Shared Function ebw() As String
            Return String.Empty
        End Function
        Friend Shared Function ebx() As String
            Return String.Empty
        End Function
        Friend Shared Function eby() As String
            Return String.Empty
        End Function
        Friend Shared Function ebz() As String
            Return String.Empty
        End Function
        Friend Shared Function eca() As String
            Return String.Empty
        End Function
        Friend Shared Function ecb() As String
            Return String.Empty
        End Function
        Friend Shared Function ecc() As String
            Return String.Empty
        End Function
        Friend Shared Function ecd() As String
            Return String.Empty
        End Function
        Friend Shared Function ece() As String
            Return String.Empty
        End Function
        Friend Shared Function ecf() As String
            Return String.Empty
        End Function
        Friend Shared Function ecg() As String
            Return String.Empty
        End Function
        Friend Shared Function ech() As String
            Return String.Empty
        End Function
        Friend Shared Function eci() As String
            Return String.Empty
        End Function
        Friend Shared Function ecj() As String
            Return String.Empty
        End Function
        Friend Shared Function eck() As String
            Return String.Empty
        End Function
        Friend Shared Function ecl() As String
            Return String.Empty
        End Function
        Friend Shared Function ecm() As String
            Return String.Empty
        End Function
        Friend Shared Function ecn() As String
            Return String.Empty
        End Function
        Friend Shared Function eco() As String
            Return String.Empty
        End Function
        Friend Shared Function ecp() As String
            Return String.Empty
        End Function
        Friend Shared Function ecq() As String
            Return String.Empty
        End Function
        Friend Shared Function ecr() As String
            Return String.Empty
        End Function
        Friend Shared Function ecs() As String
            Return String.Empty
        End Function
        Friend Shared Function ect() As String
            Return String.Empty
        End Function
        Friend Shared Function ecu() As String
            Return String.Empty
        End Function
        Friend Shared Function ecv() As String
            Return String.Empty
        End Function
        Friend Shared Function ecw() As String
            Return String.Empty
        End Function
        Friend Shared Function ecx() As String
            Return String.Empty
        End Function
        Friend Shared Function ecy() As String
            Return String.Empty
        End Function
        Friend Shared Function ecz() As String
            Return String.Empty
        End Function
        Friend Shared Function eda() As String
            Return String.Empty
        End Function
        Friend Shared Function edb() As String
            Return String.Empty
        End Function
        Friend Shared Function edc() As String
            Return String.Empty
        End Function
        Friend Shared Function edd() As String
            Return String.Empty
        End Function
        Friend Shared Function ede() As String
            Return String.Empty
        End Function
        Friend Shared Function edf() As String
            Return String.Empty
        End Function
        Friend Shared Function edg() As String
            Return String.Empty
        End Function
        Friend Shared Function edh() As String
            Return String.Empty
        End Function
        Friend Shared Function edi() As String
            Return String.Empty
        End Function
        Friend Shared Function edj() As String
            Return String.Empty
        End Function
        Friend Shared Function edk() As String
            Return String.Empty
        End Function
        Friend Shared Function edl() As String
            Return String.Empty
        End Function
        Friend Shared Function edm() As String
            Return String.Empty
        End Function
        Friend Shared Function edn() As String
            Return String.Empty
        End Function
        Friend Shared Function edo() As String
            Return String.Empty
        End Function
        Friend Shared Function edp() As String
            Return String.Empty
        End Function
        Friend Shared Function edq() As String
            Return String.Empty
        End Function
        Friend Shared Function edr() As String
            Return String.Empty
        End Function
        Friend Shared Function eds() As String
            Return String.Empty
        End Function
        Friend Shared Function edt() As String
            Return String.Empty
        End Function
        Friend Shared Function edu() As String
            Return String.Empty
        End Function
        Friend Shared Function edv() As String
            Return String.Empty
        End Function
        Friend Shared Function edw() As String
            Return String.Empty
        End Function
        Friend Shared Function edx() As String
            Return String.Empty
        End Function
        Friend Shared Function edy() As String
            Return String.Empty
        End Function
        Friend Shared Function edz() As String
            Return String.Empty
        End Function
        Friend Shared Function ega() As String
            Return String.Empty
        End Function
        Friend Shared Function egh() As String
            Return String.Empty
        End Function
        Friend Shared Function egk() As String
            Return String.Empty
        End Function
        Friend Shared Function egy() As String
            Return String.Empty
        End Function
        Friend Shared Function egz() As String
            Return String.Empty
        End Function
        Friend Shared Function eha() As String
            Return String.Empty
        End Function
        Friend Shared Function ehb() As String
            Return String.Empty
        End Function
        Friend Shared Function ehc() As String
            Return String.Empty
        End Function
        Friend Shared Function ehd() As String
            Return String.Empty
        End Function
        Friend Shared Function ehe() As String
            Return String.Empty
        End Function
        Friend Shared Function ehf() As String
            Return String.Empty
        End Function
        Friend Shared Function ehg() As String
            Return String.Empty
        End Function
        Friend Shared Function ehh() As String
            Return String.Empty
        End Function
        Friend Shared Function ehi() As String
            Return String.Empty
        End Function
        Friend Shared Function ehj() As String
            Return String.Empty
        End Function
        Friend Shared Function ehk() As String
            Return String.Empty
        End Function
        Friend Shared Function ehl() As String
            Return String.Empty
        End Function
        Friend Shared Function ehm() As String
            Return String.Empty
        End Function
        Friend Shared Function ehn() As String
            Return String.Empty
        End Function
        Friend Shared Function eho() As String
            Return String.Empty
        End Function
        Friend Shared Function ehp() As String
            Return String.Empty
        End Function
        Friend Shared Function ehq() As String
            Return String.Empty
        End Function
        Friend Shared Function ehr() As String
            Return String.Empty
        End Function
        Friend Shared Function ehs() As String
            Return String.Empty
        End Function
        Friend Shared Function eht() As String
            Return String.Empty
        End Function
        Friend Shared Function ehu() As String
            Return String.Empty
        End Function
        Friend Shared Function ehv() As String
            Return String.Empty
        End Function
        Friend Shared Function ehw() As String
            Return String.Empty
        End Function
        Friend Shared Function ehx() As String
            Return String.Empty
        End Function
        Friend Shared Function ehy() As String
            Return String.Empty
        End Function
        Friend Shared Function ehz() As String
            Return String.Empty
        End Function
        Friend Shared Function eia() As String
            Return String.Empty
        End Function
        Friend Shared Function eib() As String
            Return String.Empty
        End Function
        Friend Shared Function eic() As String
            Return String.Empty
        End Function
        Friend Shared Function eid() As String
            Return String.Empty
        End Function
        Friend Shared Function eie() As String
            Return String.Empty
        End Function
        Friend Shared Function eif() As String
            Return String.Empty
        End Function
        Friend Shared Function eig() As String
            Return String.Empty
        End Function
        Friend Shared Function eih() As String
            Return String.Empty
        End Function
        Friend Shared Function eii() As String
            Return String.Empty
        End Function
        Friend Shared Function eij() As String
            Return String.Empty
        End Function
        Friend Shared Function eik() As String
            Return String.Empty
        End Function
        Friend Shared Function eil() As String
            Return String.Empty
        End Function
        Friend Shared Function eim() As String
            Return String.Empty
        End Function
        Friend Shared Function ein() As String
            Return String.Empty
        End Function
        Friend Shared Function eio() As String
            Return String.Empty
        End Function
        Friend Shared Function eip() As String
            Return String.Empty
        End Function
        Friend Shared Function eiq() As String
            Return String.Empty
        End Function
        Friend Shared Function eir() As String
            Return String.Empty
        End Function
        Friend Shared Function eis() As String
            Return String.Empty
        End Function
        Friend Shared Function eit() As String
            Return String.Empty
        End Function
        Friend Shared Function eiu() As String
            Return String.Empty
        End Function
        Friend Shared Function eiv() As String
            Return String.Empty
        End Function
        Friend Shared Function eiw() As String
            Return String.Empty
        End Function
        Friend Shared Function eix() As String
            Return String.Empty
        End Function
        Friend Shared Function eiy() As String
            Return String.Empty
        End Function
        Friend Shared Function eiz() As String
            Return String.Empty
        End Function
        Friend Shared Function eja() As String
            Return String.Empty
        End Function
        Friend Shared Function ejb() As String
            Return String.Empty
        End Function
        Friend Shared Function ejc() As String
            Return String.Empty
        End Function
        Friend Shared Function ejd() As String
            Return String.Empty
        End Function
        Friend Shared Function eje() As String
            Return String.Empty
        End Function
        Friend Shared Function ejf() As String
            Return String.Empty
        End Function
        Friend Shared Function ejg() As String
            Return String.Empty
        End Function
        Friend Shared Function ejh() As String
            Return String.Empty
        End Function
        Friend Shared Function eji() As String
            Return String.Empty
        End Function
        Friend Shared Function ejj() As String
            Return String.Empty
        End Function
        Friend Shared Function ejw() As String
            Return String.Empty
        End Function
        Friend Shared Function ejx() As String
            Return String.Empty
        End Function
        Friend Shared Function ejz() As String
            Return String.Empty
        End Function
        Friend Shared Function eka() As String
            Return String.Empty
        End Function
        Friend Shared Function ekb() As String
            Return String.Empty
        End Function
        Friend Shared Function ekc() As String
            Return String.Empty
        End Function
        Friend Shared Function ekd() As String
            Return String.Empty
        End Function
        Friend Shared Function eke() As String
            Return String.Empty
        End Function
        Friend Shared Function ekf() As String
            Return String.Empty
        End Function
        Friend Shared Function ekg() As String
            Return String.Empty
        End Function
        Friend Shared Function ekh() As String
            Return String.Empty
        End Function
        Friend Shared Function eki() As String
            Return String.Empty
        End Function
        Friend Shared Function ekj() As String
            Return String.Empty
        End Function
        Friend Shared Function ekk() As String
            Return String.Empty
        End Function
        Friend Shared Function ekl() As String
            Return String.Empty
        End Function
        Friend Shared Function ekm() As String
            Return String.Empty
        End Function
        Friend Shared Function ekn() As String
            Return String.Empty
        End Function
        Friend Shared Function eko() As String
            Return String.Empty
        End Function
        Friend Shared Function ekp() As String
            Return String.Empty
        End Function
        Friend Shared Function ekq() As String
            Return String.Empty
        End Function
        Friend Shared Function ekr() As String
            Return String.Empty
        End Function
        Friend Shared Function eks() As String
            Return String.Empty
        End Function
        Friend Shared Function ekt() As String
            Return String.Empty
        End Function
        Friend Shared Function eku() As String
            Return String.Empty
        End Function
        Friend Shared Function ekv() As String
            Return String.Empty
        End Function
        Friend Shared Function ekw() As String
            Return String.Empty
        End Function
        Friend Shared Function ekx() As String
            Return String.Empty
        End Function
        Friend Shared Function eky() As String
            Return String.Empty
        End Function
        Friend Shared Function ekz() As String
            Return String.Empty
        End Function
        Friend Shared Function ela() As String
            Return String.Empty
        End Function
        Friend Shared Function elb() As String
            Return String.Empty
        End Function
        Friend Shared Function elc() As String
            Return String.Empty
        End Function
        Friend Shared Function eld() As String
            Return String.Empty
        End Function
        Friend Shared Function ele() As String
            Return String.Empty
        End Function
        Friend Shared Function elf() As String
            Return String.Empty
        End Function
        Friend Shared Function elg() As String
            Return String.Empty
        End Function
        Friend Shared Function elh() As String
            Return String.Empty
        End Function
        Friend Shared Function eli() As String
            Return String.Empty
        End Function
        Friend Shared Function ell() As String
            Return String.Empty
        End Function
        Friend Shared Function emg() As String
            Return String.Empty
        End Function
        Friend Shared Function emh() As String
            Return String.Empty
        End Function
        Friend Shared Function emi() As String
            Return String.Empty
        End Function
        Friend Shared Function emj() As String
            Return String.Empty
        End Function
        Friend Shared Function emk() As String
            Return String.Empty
        End Function
        Friend Shared Function emm() As String
            Return String.Empty
        End Function
        Friend Shared Function emn() As String
            Return String.Empty
        End Function
        Friend Shared Function emo() As String
            Return String.Empty
        End Function
        Friend Shared Function emp() As String
            Return String.Empty
        End Function
        Friend Shared Function emq() As String
            Return String.Empty
        End Function
        Friend Shared Function emr() As String
            Return String.Empty
        End Function
        Friend Shared Function ems() As String
            Return String.Empty
        End Function
        Friend Shared Function emt() As String
            Return String.Empty
        End Function
        Friend Shared Function emu() As String
            Return String.Empty
        End Function
        Friend Shared Function emv() As String
            Return String.Empty
        End Function
        Friend Shared Function emw() As String
            Return String.Empty
        End Function
        Friend Shared Function emx() As String
            Return String.Empty
        End Function
        Friend Shared Function emy() As String
            Return String.Empty
        End Function
        Friend Shared Function emz() As String
            Return String.Empty
        End Function
        Friend Shared Function ena() As String
            Return String.Empty
        End Function
        Friend Shared Function enb() As String
            Return String.Empty
        End Function
        Friend Shared Function enc() As String
            Return String.Empty
        End Function
        Friend Shared Function [end]() As String
            Return String.Empty
        End Function
        Friend Shared Function ene() As String
            Return String.Empty
        End Function
        Friend Shared Function enf() As String
            Return String.Empty
        End Function
        Friend Shared Function eng() As String
            Return String.Empty
        End Function
        Friend Shared Function enh() As String
            Return String.Empty
        End Function
        Friend Shared Function eni() As String
            Return String.Empty
        End Function
        Friend Shared Function eou() As String
            Return String.Empty
        End Function
        Friend Shared Function eov() As String
            Return String.Empty
        End Function
        Friend Shared Function eow() As String
            Return String.Empty
        End Function
        Friend Shared Function eox() As String
            Return String.Empty
        End Function
        Friend Shared Function eoy() As String
            Return String.Empty
        End Function
        Friend Shared Function eoz() As String
            Return String.Empty
        End Function
        Friend Shared Function epa() As String
            Return String.Empty
        End Function
        Friend Shared Function epb() As String
            Return String.Empty
        End Function
        Friend Shared Function epc() As String
            Return String.Empty
        End Function
        Friend Shared Function epd() As String
            Return String.Empty
        End Function
        Friend Shared Function epe() As String
            Return String.Empty
        End Function
        Friend Shared Function epf() As String
            Return String.Empty
        End Function
        Friend Shared Function epg() As String
            Return String.Empty
        End Function
        Friend Shared Function eph() As String
            Return String.Empty
        End Function
        Friend Shared Function epi() As String
            Return String.Empty
        End Function
        Friend Shared Function epj() As String
            Return String.Empty
        End Function
        Friend Shared Function epk() As String
            Return String.Empty
        End Function
        Friend Shared Function epl() As String
            Return String.Empty
        End Function
        Friend Shared Function epm() As String
            Return String.Empty
        End Function
        Friend Shared Function epn() As String
            Return String.Empty
        End Function
        Friend Shared Function epo() As String
            Return String.Empty
        End Function
        Friend Shared Function epp() As String
            Return String.Empty
        End Function
        Friend Shared Function epq() As String
            Return String.Empty
        End Function
        Friend Shared Function epr() As String
            Return String.Empty
        End Function
        Friend Shared Function eps() As String
            Return String.Empty
        End Function
        Friend Shared Function ept() As String
            Return String.Empty
        End Function
        Friend Shared Function epu() As String
            Return String.Empty
        End Function
        Friend Shared Function epv() As String
            Return String.Empty
        End Function
        Friend Shared Function evz() As String
            Return String.Empty
        End Function
        Friend Shared Function ewm() As String
            Return String.Empty
        End Function
        Friend Shared Function ewn() As String
            Return String.Empty
        End Function
        Friend Shared Function ewo() As String
            Return String.Empty
        End Function
        Friend Shared Function flh() As String
            Return String.Empty
        End Function
        Friend Shared Function fli() As String
            Return String.Empty
        End Function
        Friend Shared Function flj() As String
            Return String.Empty
        End Function
        Friend Shared Function flk() As String
            Return String.Empty
        End Function
        Friend Shared Function fll() As String
            Return String.Empty
        End Function
        Friend Shared Function flm() As String
            Return String.Empty
        End Function
        Friend Shared Function fln() As String
            Return String.Empty
        End Function
        Friend Shared Function flo() As String
            Return String.Empty
        End Function
        Friend Shared Function flp() As String
            Return String.Empty
        End Function
        Friend Shared Function flq() As String
            Return String.Empty
        End Function
        Friend Shared Function flr() As String
            Return String.Empty
        End Function
        Friend Shared Function fls() As String
            Return String.Empty
        End Function
        Friend Shared Function fpe() As String
            Return String.Empty
        End Function
        Friend Shared Function fpf() As String
            Return String.Empty
        End Function
        Friend Shared Function fpg() As String
            Return String.Empty
        End Function
        Friend Shared Function fph() As String
            Return String.Empty
        End Function
        Friend Shared Function fqa() As String
            Return String.Empty
        End Function
        Friend Shared Function fqb() As String
            Return String.Empty
        End Function
        Friend Shared Function fqc() As String
            Return String.Empty
        End Function
        Friend Shared Function fqe() As String
            Return String.Empty
        End Function
        Friend Shared Function fqi() As String
            Return String.Empty
        End Function
        Friend Shared Function fqj() As String
            Return String.Empty
        End Function
        Friend Shared Function fqk() As String
            Return String.Empty
        End Function
        Friend Shared Function fql() As String
            Return String.Empty
        End Function
        Friend Shared Function fqm() As String
            Return String.Empty
        End Function
        Friend Shared Function fqn() As String
            Return String.Empty
        End Function
        Friend Shared Function Ό() As String
            Return String.Empty
        End Function
        Friend Shared Function Γ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ψ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ω() As String
            Return String.Empty
        End Function
        Friend Shared Function Ϊ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ϋ() As String
            Return String.Empty
        End Function
        Friend Shared Function ά() As String
            Return String.Empty
        End Function
        Friend Shared Function β() As String
            Return String.Empty
        End Function
        Friend Shared Function ε() As String
            Return String.Empty
        End Function
        Friend Shared Function ζ() As String
            Return String.Empty
        End Function
        Friend Shared Function θ() As String
            Return String.Empty
        End Function
        Friend Shared Function ρ() As String
            Return String.Empty
        End Function
        Friend Shared Function ύ() As String
            Return String.Empty
        End Function
        Friend Shared Function ώ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ё() As String
            Return String.Empty
        End Function
        Friend Shared Function Ђ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ѓ() As String
            Return String.Empty
        End Function
        Friend Shared Function Є() As String
            Return String.Empty
        End Function
        Friend Shared Function Е() As String
            Return String.Empty
        End Function
        Friend Shared Function И() As String
            Return String.Empty
        End Function
        Friend Shared Function К() As String
            Return String.Empty
        End Function
        Friend Shared Function М() As String
            Return String.Empty
        End Function
        Friend Shared Function Н() As String
            Return String.Empty
        End Function
        Friend Shared Function О() As String
            Return String.Empty
        End Function
        Friend Shared Function У() As String
            Return String.Empty
        End Function
        Friend Shared Function Ф() As String
            Return String.Empty
        End Function
        Friend Shared Function Ц() As String
            Return String.Empty
        End Function
        Friend Shared Function Ч() As String
            Return String.Empty
        End Function
        Friend Shared Function Ш() As String
            Return String.Empty
        End Function
        Friend Shared Function Щ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ъ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ы() As String
            Return String.Empty
        End Function
        Friend Shared Function Ь() As String
            Return String.Empty
        End Function
        Friend Shared Function Э() As String
            Return String.Empty
        End Function
        Friend Shared Function Ю() As String
            Return String.Empty
        End Function
        Friend Shared Function Я() As String
            Return String.Empty
        End Function
        Friend Shared Function а() As String
            Return String.Empty
        End Function
        Friend Shared Function б() As String
            Return String.Empty
        End Function
        Friend Shared Function в() As String
            Return String.Empty
        End Function
        Friend Shared Function г() As String
            Return String.Empty
        End Function
        Friend Shared Function д() As String
            Return String.Empty
        End Function
        Friend Shared Function ж() As String
            Return String.Empty
        End Function
        Friend Shared Function з() As String
            Return String.Empty
        End Function
        Friend Shared Function й() As String
            Return String.Empty
        End Function
        Friend Shared Function л() As String
            Return String.Empty
        End Function
        Friend Shared Function п() As String
            Return String.Empty
        End Function
        Friend Shared Function р() As String
            Return String.Empty
        End Function
        Friend Shared Function с() As String
            Return String.Empty
        End Function
        Friend Shared Function т() As String
            Return String.Empty
        End Function
        Friend Shared Function ѕ() As String
            Return String.Empty
        End Function
        Friend Shared Function і() As String
            Return String.Empty
        End Function
        Friend Shared Function ї() As String
            Return String.Empty
        End Function
        Friend Shared Function ј() As String
            Return String.Empty
        End Function
        Friend Shared Function љ() As String
            Return String.Empty
        End Function
        Friend Shared Function њ() As String
            Return String.Empty
        End Function
        Friend Shared Function ћ() As String
            Return String.Empty
        End Function
        Friend Shared Function ќ() As String
            Return String.Empty
        End Function
        Friend Shared Function ў() As String
            Return String.Empty
        End Function
        Friend Shared Function џ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ґ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ғ() As String
            Return String.Empty
        End Function
        Friend Shared Function Җ() As String
            Return String.Empty
        End Function
        Friend Shared Function Қ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ҝ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ң() As String
            Return String.Empty
        End Function
        Friend Shared Function Ү() As String
            Return String.Empty
        End Function
        Friend Shared Function Ұ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ҳ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ҹ() As String
            Return String.Empty
        End Function
        Friend Shared Function Һ() As String
            Return String.Empty
        End Function
        Friend Shared Function Ә() As String
            Return String.Empty
        End Function
        Friend Shared Function Ө() As String
            Return String.Empty
        End Function
    End Class
End Namespace
