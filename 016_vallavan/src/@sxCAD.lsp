; Lenh tat cua vallavan: moi lenh tat goi mot lenh cua chuong trinh.
; Thiet lap ve
(defun c:SST()(command "SSETUP_SXCAD")(princ))
; Dang ky ban quyen
(defun c:DKY()(command "DANGKY_SXCAD")(princ))
